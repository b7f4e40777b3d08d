' Derives a trait's character damage, radius, armor divisor, damage type and location tags from
' its base tags and any bonuses aimed at those tags. privCalcChar_NEW_MiniMode_Start runs first:
' it rebuilds each mode's minimode_* tags, splitting comma-separated damage lists into parallel
' lists, and sets HasMiniModes on modes and on the trait. The *_NEW_MiniModes routines read that
' flag and those tags. When no bonus applies, they copy the trait-level minimode value into the
' char* tag; otherwise they compute each minimode and join the results per mode with ", ".
' privCalcCharDamage handles the ordinary "|"-separated damage modes, applying multipliers,
' adders, caps and dice/adds conversion, and sets Dirty when chardamage changes.
Imports System.Collections.Specialized

Partial Public Class GCATrait
    Implements ITaggedObject, ICollectibleObject, IModifiableObject

#Region "Properties"

#Region "Modes"
#End Region

#End Region

#Region "Methods"

#Region "Calculating the Character"
    ''' <summary>
    ''' Sets up the trait for a minimode calculation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcChar_NEW_MiniMode_Start()

        Dim BaseDam As String
        Dim BaseAD As String
        Dim BaseDamType As String
        Dim basedamages() As String
        Dim baseADs() As String
        Dim baseDamTypes() As String
        Dim BaseRad As String
        Dim baseRadii() As String
        Dim I As Integer
        Dim UBdams As Integer
        Dim AdderString As String
        Dim objMode As Mode

        Dim K As Integer

        ' The flag is reset before the scan, so the trait flag ends True only if some mode is
        ' found to have minimodes in this pass.
        HasMiniModes = False

        For Each objMode In Modes
            ' Old minimode tags are removed first, so a mode whose damage is no longer a list does
            ' not keep stale per-minimode values from an earlier calculation.
            objMode.DeleteTag("minimode_damage")
            objMode.DeleteTag("minimode_armordivisor")
            objMode.DeleteTag("minimode_damtype")
            objMode.DeleteTag("minimode_radius")
            objMode.HasMiniModes = False

            BaseDam = objMode.TagItem("damage")
            BaseAD = objMode.TagItem("armordivisor")
            BaseDamType = objMode.TagItem("damtype")
            BaseRad = objMode.TagItem("radius")

            ' A comma outside braces, parentheses and quotes marks a list of minimode damages,
            ' e.g. "2d, {1d+1}"; a comma inside such containers does not split the list.
            If InStrWithContainers(BaseDam, ",", MatchContainers.BracesParensQuotes, 1) Then
                objMode.HasMiniModes = True
                HasMiniModes = True
                ' The four lists are parsed in parallel. The damage list alone decides how many
                ' minimodes exist, and every loop below reads from index 1 up to its upper bound.
                basedamages = ParseArray(BaseDam, ",", ParserMatch.BracesParensQuotes)
                baseADs = ParseArray(BaseAD, ",", ParserMatch.BracesParensQuotes)
                baseDamTypes = ParseArray(BaseDamType, ",", ParserMatch.BracesParensQuotes)
                baseRadii = ParseArray(BaseRad, ",", ParserMatch.BracesParensQuotes)
                UBdams = UBound(basedamages)

                ' damage
                AdderString = ""
                ' Rejoins the damage entries with ", " after removing their quote or brace fences,
                ' so "2d, {1d+1}" becomes "2d, 1d+1".
                For K = 1 To UBdams
                    If K = 1 Then
                        AdderString = UnFence(basedamages(K), MatchContainers.QuotesBraces)
                    Else
                        AdderString = AdderString & ", " & UnFence(basedamages(K), MatchContainers.QuotesBraces)
                    End If
                Next K
                objMode.TagItem("minimode_damage") = AdderString

                ' armor divisor
                AdderString = ""
                ' The armor divisor list is padded to the length of the damage list. For damage
                ' "2d, 1d+1" and armordivisor "2", the second pass finds K beyond the parsed bound
                ' and appends ", ", giving "2, ", so positions still line up with the damage
                ' entries. Entries past the damage count are dropped.
                For K = 1 To UBdams
                    If K <= UBound(baseADs) Then
                        If K = 1 Then
                            AdderString = UnFence(baseADs(K), MatchContainers.QuotesBraces)
                        Else
                            AdderString = AdderString & ", " & UnFence(baseADs(K), MatchContainers.QuotesBraces)
                        End If
                    Else
                        AdderString = AdderString & ", "
                    End If
                Next K
                objMode.TagItem("minimode_armordivisor") = AdderString

                ' damtype
                AdderString = ""
                ' Same padding rule as the armor divisor: missing damage types become empty slots,
                ' and extra ones beyond the damage count are dropped.
                For K = 1 To UBdams
                    If K <= UBound(baseDamTypes) Then
                        If K = 1 Then
                            AdderString = UnFence(baseDamTypes(K), MatchContainers.QuotesBraces)
                        Else
                            AdderString = AdderString & ", " & UnFence(baseDamTypes(K), MatchContainers.QuotesBraces)
                        End If
                    Else
                        AdderString = AdderString & ", "
                    End If
                Next K
                objMode.TagItem("minimode_damtype") = AdderString

                ' radius
                AdderString = ""
                ' Radius entries follow the same padding and truncation, so all four minimode tags
                ' hold the same number of comma positions.
                For K = 1 To UBdams
                    If K <= UBound(baseRadii) Then
                        If K = 1 Then
                            AdderString = UnFence(baseRadii(K), MatchContainers.QuotesBraces)
                        Else
                            AdderString = AdderString & ", " & UnFence(baseRadii(K), MatchContainers.QuotesBraces)
                        End If
                    Else
                        AdderString = AdderString & ", "
                    End If
                Next K
                objMode.TagItem("minimode_radius") = AdderString

            Else
                ' Without a list, the base values are copied unchanged, so later steps can read
                ' minimode_* tags on every mode whether or not it has minimodes.
                objMode.TagItem("minimode_damage") = BaseDam
                objMode.TagItem("minimode_armordivisor") = BaseAD
                objMode.TagItem("minimode_damtype") = BaseDamType
                objMode.TagItem("minimode_radius") = BaseRad
            End If
        Next objMode

        ' Second pass: a bonus that targets a minimode tag can turn minimodes on for a mode even
        ' when its damage has no comma.
        For I = 1 To Modes.Count
            objMode = Modes.Mode(I)
            If Me.AnyBonusesAffectingTagApplyToMode(objMode, "minimode") Then
                objMode.HasMiniModes = True
                Me.HasMiniModes = True
            End If
            ' Only modes flagged with minimodes get their minimode bonuses parsed and assigned.
            If Not objMode.HasMiniModes Then Continue For
            privCalcChar_NEW_MiniMode_ParseAndAssignMiniModeBonuses(objMode)
        Next I
    End Sub
#End Region

#Region "Calculating Damage"
    ''' <summary>
    ''' calculates the normal damage with minimodes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcCharDamage_NEW_MiniModes()

        ' Relies on HasMiniModes as set by privCalcChar_NEW_MiniMode_Start, which therefore has to
        ' run before this routine.
        If HasMiniModes = False Then Exit Sub

        Dim myMode As Mode
        Dim CD As String
        Dim outdam As String
        Dim D As String
        Dim outD As String
        Dim CurMod As Boolean

        CurMod = False

        If HasBonusAffectingTag("damage") Then CurMod = True

        Dim minimode As Mode
        Dim I As Integer
        Dim ND As Integer

        ' The value on entry is kept so a change can be detected and Dirty set.
        CD = TagItem("chardamage")
        outdam = ""
        ' With no damage bonus and an empty trait-level minimode_damage tag, the char tags are
        ' removed. Because outdam is still empty here, Dirty is set only when chardamage
        ' previously held a value.
        If CurMod = False AndAlso TagItem("minimode_damage") = "" Then
            DeleteTag("chardamage")
            DeleteTag("dmg")
            If outdam <> CD Then
                Dirty = True
            End If
            Exit Sub
        End If
        For I = 1 To Modes.Count
            myMode = Modes.Mode(I)
            outD = ""
            D = ""
            ND = 0
            ' Each minimode is processed, then its chardamage and dmg are joined in order with ",
            ' ", keeping the same positions as the minimode list built from the damage tag.
            For Each minimode In myMode.GetMiniModes
                ND = ND + 1
                Call privCalcCharDamage_NEW_MiniMode_Process(minimode.Index, minimode)
                If ND = 1 Then
                    outD = minimode.TagItem("chardamage")
                    D = minimode.TagItem("dmg")
                Else
                    outD = outD & ", " & minimode.TagItem("chardamage")
                    D = D & ", " & minimode.TagItem("dmg")
                End If
            Next minimode
            ' finished with the minimodes of this mode now
            myMode.TagItem("chardamage") = outD
            myMode.TagItem("dmg") = D
        Next I
        ' Re-read after the per-mode writes and compared with the entry value to decide Dirty.
        outdam = TagItem("chardamage") ' collect them
        If outdam <> CD Then
            Dirty = True
        End If

    End Sub
    ''' <summary>
    ''' sets up the charradius tag
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcCharRadius_NEW_MiniModes()
        If HasMiniModes = False Then Exit Sub
        Dim myMode As Mode
        Dim targettext As String = ""

        Dim target As Double
        Dim mult As Double
        Dim minimode As Mode
        Dim U As Integer
        Dim I As Integer
        Dim Curmod As Boolean
        Dim radii As String
        Dim BaseRad As String

        ' Without radius bonuses, the trait-level minimode_radius is copied straight into
        ' charradius, or the tag is removed when empty, and no per-minimode work is done.
        BaseRad = TagItem("minimode_radius")
        Curmod = False
        If HasBonusAffectingTag("radius") Then Curmod = True
        If Curmod = False Then
            If BaseRad <> "" Then
                TagItem("charradius") = BaseRad
            Else
                DeleteTag("charradius")
            End If
            Exit Sub
        End If
        BaseRad = ""
        For I = 1 To Modes.Count
            myMode = Modes.Mode(I)
            BaseRad = ""
            U = 0
            For Each minimode In myMode.GetMiniModes
                U = U + 1
                ' Each minimode's own radius goes through CalcRange with the target, multiplier
                ' and target text gathered for that minimode; the results are joined per mode with
                ' ", ".
                radii = minimode.TagItem("radius")
                If Curmod Then
                    GetApplicableModeTargetTagBonuses(minimode, "radius", target, mult, targettext)
                Else
                    mult = 1
                    target = 0
                End If
                radii = CalcRange(radii, mult, target, targettext, "")
                If U = 1 Then
                    BaseRad = radii
                Else
                    BaseRad = BaseRad + ", " + radii
                End If
            Next minimode
            myMode.TagItem("charradius") = BaseRad
        Next I
    End Sub
    ''' <summary>
    ''' calcs the chararmordivisor tag
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcCharArmorDivisor_NEW_MiniModes()

        If HasMiniModes = False Then Exit Sub

        Dim checkedAD As String

        Dim target As Double
        Dim mult As Double
        Dim NewEMods As StringCollection = Nothing

        Dim myMode As Mode
        Dim AD As String
        Dim minimode As Mode
        Dim U As Integer
        Dim I As Integer
        Dim CurMod As Boolean

        AD = TagItem("minimode_armordivisor")

        CurMod = False
        If HasBonusAffectingTag("armordivisor") Then CurMod = True

        ' Same shortcut as for radius: no armordivisor bonus means the trait-level
        ' minimode_armordivisor is copied, or the tag is deleted when empty.
        If CurMod = False Then
            If AD <> "" Then
                TagItem("chararmordivisor") = AD
            Else
                DeleteTag("chararmordivisor")
            End If
            Exit Sub
        End If
        AD = ""
        For I = 1 To Modes.Count
            myMode = Modes.Mode(I)
            AD = ""
            U = 0
            For Each minimode In myMode.GetMiniModes
                U = U + 1
                checkedAD = minimode.TagItem("armordivisor")
                If CurMod = True Then
                    ' Adders are requested as multipliers for armor divisors. The returned
                    ' collection goes, with mult, target and the mode number I, into
                    ' CalcArmorDivisor.
                    NewEMods = GetApplicableModeTargetTagBonuses_ButAddersAsMults(minimode, "armordivisor", target, mult)
                Else
                    mult = 1
                    target = 0
                End If
                checkedAD = CalcArmorDivisor(minimode, I, checkedAD, mult, target, NewEMods, False)
                If U = 1 Then
                    AD = checkedAD
                Else
                    AD = AD + ", " + checkedAD
                End If
            Next minimode
            myMode.TagItem("chararmordivisor") = AD
        Next I

    End Sub
    ''' <summary>
    ''' Builds chardamtype for traits with minimodes, computing each minimode's damage type and
    ''' joining them per mode with ", ".
    ''' </summary>
    Private Sub privCalcCharDamType_NEW_MiniModes()

        If HasMiniModes = False Then Exit Sub

        Dim PerlineEMods As String = ""
        Dim myMode As Mode
        Dim targettag As String
        Dim D As String
        Dim minimode As Mode
        Dim U As Integer
        Dim I As Integer
        Dim CurMod As Boolean

        targettag = TagItem("minimode_damtype")

        CurMod = False
        If HasBonusAffectingTag("damtype") Then CurMod = True

        ' A damage type containing "$" or "@" skips this copy shortcut even without bonuses, and
        ' goes through CalcDamType per minimode. Otherwise the trait-level minimode_damtype is
        ' copied, or the tag is deleted when empty.
        If CurMod = False AndAlso InStr(1, targettag, "$") <= 0 AndAlso InStr(1, targettag, "@") <= 0 Then
            If targettag <> "" Then
                TagItem("chardamtype") = targettag
            Else
                DeleteTag("chardamtype")
            End If
            Exit Sub
        End If
        targettag = ""
        For I = 1 To Modes.Count
            myMode = Modes.Mode(I)
            targettag = ""
            U = 0
            For Each minimode In myMode.GetMiniModes
                U = U + 1
                D = minimode.TagItem("damtype")
                ' The bonus text for this minimode's damtype is handed, with the base type and
                ' mode number, to CalcDamType.
                PerlineEMods = CalcApplicableModeTargetTagBonusString(minimode, "damtype")
                D = CalcDamType(minimode, I, D, PerlineEMods)
                If U = 1 Then
                    targettag = D
                Else
                    targettag = targettag & ", " & D
                End If
            Next minimode
            myMode.TagItem("chardamtype") = targettag
        Next I

    End Sub
    ''' <summary>
    ''' sets up the chardamage and dmg tags
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcCharDamage()

        Dim CharDamage As String
        Dim CharDamagemultText As String = ""
        Dim CharDamageAdder As Double
        Dim CharDamageAdderText As String = ""
        Dim AdderString As String = ""
        Dim TempDamageString As String = ""
        Dim CurMod As Boolean
        Dim SingleDice As Integer
        Dim SinglePlus As Integer
        Dim I As Integer
        Dim J As Integer
        Dim CurrentCalcDamage As String = ""
        Dim TempCalcDamage As String
        Dim CurrentCalcDiceDamage As String
        Dim BaseDamage As String
        Dim BaseDamageString As String
        Dim BaseDamageObjectADString As String = ""
        Dim AdjustedBaseDamageString As String
        Dim DamageIsText As Boolean
        Dim Noike As Boolean
        Dim SpecNoCalcDamage As Boolean
        Dim IK As Integer
        Dim DiceCap As String
        Dim PlusCap As Integer
        Dim TempDam1 As Integer
        Dim TempPlus As Integer
        Dim NewTempDam As Double
        Dim Decimals As Double
        Dim TextSlamJunk As String

        ' The value on entry is compared at the end to decide Dirty.
        CharDamage = TagItem("chardamage")
        AdjustedBaseDamageString = ""
        BaseDamageString = ""

        CurMod = False
        If HasBonusAffectingTag("damage") Then CurMod = True

        BaseDamage = TagItem("damage")
        ' Work happens when a bonus targets damage or base damage exists; otherwise chardamage and
        ' dmg are removed.
        If CurMod OrElse BaseDamage <> "" Then

            DiceCap = LCase(TagItem("maxdam"))
            TempDam1 = 0
            TempPlus = 0

            ' initialize a little here
            Dim basedamages() As String = {""}
            Dim DiceCaps() As String = {""}
            Dim BaseDamageTypes() As String

            ' The damage, maxdam and damtype tags hold one entry per damage mode, separated by
            ' "|". J is the 1-based damage mode number passed to the mode-aware helpers.
            basedamages = ParseArray(BaseDamage, "|", ParserMatch.None)
            DiceCaps = ParseArray(DiceCap, "|", ParserMatch.None)
            BaseDamageTypes = ParseArray(TagItem("damtype"), "|", ParserMatch.None)

            For J = 1 To UBound(basedamages)

                ' AdderString and CharDamagemultText are only assigned here, so when no damage
                ' bonus applies they stay empty for every mode, while the multiplier is 1 and the
                ' adder 0.
                If CurMod Then
                    Decimals = CalcApplicableModeTargetTagMult(J, "damage")
                    CharDamagemultText = CalcApplicableModeTargetTagMultString(J, "damage")
                    CharDamageAdder = CalcApplicableModeTargetTagBonus(J, "damage")
                    AdderString = CalcApplicableModeTargetTagBonusString(J, "damage")
                Else
                    Decimals = 1
                    CharDamageAdder = 0
                End If
                DamageIsText = False
                ' The damageistext tag is read per damage mode. When set, the cap, dx and
                ' multiplier handling below is skipped and the text branch is taken.
                If DamageModeTagItem(J, "damageistext") <> "" Then DamageIsText = True
                BaseDamageObjectADString = AdderString
                CharDamageAdderText = CharDamagemultText
                BaseDamage = Trim(basedamages(J))
                TextSlamJunk = ""
                ' A leading "slam" or "~" is stripped before calculation and put back on the
                ' result near the end; e.g. "slam+2" is calculated as "+2".
                If Left(LCase(BaseDamage), 4) = "slam" Then
                    TextSlamJunk = "slam"
                    BaseDamage = Mid(BaseDamage, 5)
                End If
                If Left(BaseDamage, 1) = "~" Then
                    TextSlamJunk = "~"
                    BaseDamage = Mid(BaseDamage, 2)
                End If
                If Not DamageIsText Then
                    ' If maxdam lists fewer entries than there are damage modes, the last cap is
                    ' reused.
                    If J > UBound(DiceCaps) Then
                        DiceCap = DiceCaps(UBound(DiceCaps))
                    Else
                        DiceCap = DiceCaps(J)
                    End If
                    If DiceCap <> "" Then
                        ' A cap is used only when its first character is a nonzero digit. It is
                        ' split at "d" into dice and adds, so "3d+2" gives TempDam1 3 and TempPlus
                        ' 2.
                        If Val(Left(DiceCap, 1)) = 0 Then
                        Else
                            PlusCap = InStr(1, DiceCap, "d")
                            If PlusCap > 0 Then
                                TempDam1 = Solver(Left(DiceCap, PlusCap - 1), Me)
                                TempPlus = Solver(Mid(DiceCap, PlusCap + 1), Me)
                            End If
                        End If
                    End If
                    ' dmg records the base kind: "thr" for text containing "thr" or "th", "sw" for
                    ' "sw", otherwise the dice count before "d", and a single space when "d" is
                    ' missing or comes first.
                    CurrentCalcDamage = ""
                    If InStr(1, BaseDamage, "thr") <> 0 Then
                        CurrentCalcDamage = "thr"
                    End If
                    If CurrentCalcDamage = "" AndAlso InStr(1, BaseDamage, "th") <> 0 Then
                        CurrentCalcDamage = "thr"
                    End If
                    If CurrentCalcDamage = "" AndAlso InStr(1, BaseDamage, "sw") <> 0 Then
                        CurrentCalcDamage = "sw"
                    End If
                    If CurrentCalcDamage = "" Then
                        PlusCap = InStr(1, LCase(BaseDamage), "d")
                        If PlusCap > 1 Then
                            CurrentCalcDamage = OutNumberShorter(Solver(Left(BaseDamage, PlusCap - 1), Me))
                            ' A "dx" multiplier is folded into the dice count by reading the
                            ' digits after the x. "2dx3+1" stops at "+" and gives 2*3 = 6; if only
                            ' digits follow, the loop runs past the end and the whole tail is
                            ' used.
                            If Mid(BaseDamage, PlusCap + 1, 1) = "x" Then
                                For I = PlusCap + 2 To Len(BaseDamage)
                                    If IsNumeric(Mid(BaseDamage, I, 1)) Then
                                    Else
                                        CurrentCalcDamage = OutNumberShorter(Solver(CurrentCalcDamage & "*" & Mid(BaseDamage, PlusCap + 2, I - PlusCap - 2), Me))
                                        Exit For
                                    End If
                                Next I
                                If I > Len(BaseDamage) Then
                                    CurrentCalcDamage = OutNumberShorter(Solver(CurrentCalcDamage & "*" & Mid(BaseDamage, PlusCap + 2), Me))
                                End If
                            End If
                        Else
                            CurrentCalcDamage = " "
                        End If
                    End If

                    ' The damage is rebuilt only when a multiplier applies: the current dice are
                    ' turned into a count of average dice, scaled, and mapped back to a dice
                    ' expression.
                    If Decimals <> 1 OrElse CharDamageAdderText <> "" Then
                        CurrentCalcDiceDamage = CalcDamage(BaseDamage, Me, J)
                        PlusCap = InStr(1, CurrentCalcDiceDamage, "d")
                        If PlusCap > 0 Then
                            SingleDice = Solver(Left(CurrentCalcDiceDamage, PlusCap - 1), Me)
                            SinglePlus = Solver(Mid(CurrentCalcDiceDamage, PlusCap + 1), Me)
                        Else
                            SingleDice = 0
                            SinglePlus = Solver(CurrentCalcDiceDamage, Me)
                        End If
                        ' Dividing by 3.5, the mean of one die, expresses dice plus adds as a
                        ' number of dice: 2d+1 gives (7+1)/3.5 ≈ 2.29.
                        NewTempDam = ((SingleDice * 3.5) + SinglePlus) / 3.5 ' avg of 3.5 average
                        NewTempDam = NewTempDam * Decimals
                        If CharDamageAdderText <> "" Then
                            ' The multiplier text gets its %curmode and $modetag() substitutions
                            ' for mode J before being solved and applied as a further factor.
                            Call privCalcCharDamageSpecialCaseSubs(CharDamageAdderText, J)
                            CharDamageAdderText = TextFunctionSolver(CharDamageAdderText, Me)
                            NewTempDam = NewTempDam * Solver(CharDamageAdderText, Me)
                        End If
                        NewTempDam = Math.Round(NewTempDam, 2, MidpointRounding.AwayFromZero)

                        ' The rounded dice count is mapped back to dice notation. Continuing 2d+1
                        ' with a 1.5 multiplier, 2.29 × 1.5 rounds to 3.43, which gives "3d" with
                        ' a fraction of 0.43, so "3d+2".
                        Select Case NewTempDam
                            Case 0
                                BaseDamage = "0d"
                            ' Below one die, bands pick 1d with a penalty from -5 up to plain 1d;
                            ' at two decimals the bands leave no gaps.
                            Case 0.01 To 0.32
                                BaseDamage = "1d-5"
                            Case 0.33 To 0.42
                                BaseDamage = "1d-4"
                            Case 0.43 To 0.56
                                BaseDamage = "1d-3"
                            Case 0.57 To 0.75
                                BaseDamage = "1d-2"
                            Case 0.76 To 0.95
                                BaseDamage = "1d-1"
                            Case 0.96 To 0.99
                                BaseDamage = "1d"
                            Case 1.0 To 12.0
                                BaseDamage = "" & Int(NewTempDam) & "d"
                                ' single adder
                                Decimals = Math.Round(NewTempDam - Int(NewTempDam), 2, MidpointRounding.AwayFromZero)
                                Select Case Decimals
                                    Case Is <= 0.14
                                    Case 0.15 To 0.42
                                        BaseDamage = BaseDamage & "+1"
                                    Case 0.43 To 0.64
                                        BaseDamage = BaseDamage & "+2"
                                    Case 0.65 To 0.85
                                        BaseDamage = BaseDamage & "+1d-1"
                                    Case Is > 0.85
                                        BaseDamage = BaseDamage & "+1d"
                                End Select
                            ' Above 12 dice, the result becomes 6d times a rounded factor; e.g. 14
                            ' gives 14/6 ≈ 2.33, so "6d*2".
                            Case Is > 12.0
                                BaseDamage = "6d*" & Math.Round((NewTempDam / 6), 0, MidpointRounding.AwayFromZero)
                        End Select
                    End If
                End If
                ' DoNoBase and DoNoCalc inspect the bonus text. When DoNoCalc is true, the built
                ' damage string is kept as written instead of being passed through CalcDamage.
                Noike = DoNoBase(BaseDamageObjectADString, BaseDamage)
                SpecNoCalcDamage = DoNoCalc(BaseDamageObjectADString)

                ' Text damage is not reduced to dice. Only the adder and bonus text are calculated
                ' and a leading "0d" is removed; the result is then appended to the base text with
                ' a "+", unless it already starts with "-".
                If DamageIsText Then
                    TempCalcDamage = ""
                    If CharDamageAdder <> 0 Then
                        If CharDamageAdder < 0 Then
                            TempCalcDamage = TempCalcDamage & CStr(CharDamageAdder)
                        Else
                            TempCalcDamage = TempCalcDamage & "+" & CStr(CharDamageAdder)
                        End If
                    End If
                    TempCalcDamage = TempCalcDamage & BaseDamageObjectADString
                    IK = 0
                    TempCalcDamage = CalcDamage(TempCalcDamage, Me, J)
                    TempCalcDamage = Trim(TempCalcDamage)
                    If Left(TempCalcDamage, 2) = "0d" Then TempCalcDamage = Mid(TempCalcDamage, 3)
                    If TempCalcDamage = "" Then
                        TempCalcDamage = BaseDamage
                    ElseIf Left(TempCalcDamage, 1) <> "-" Then
                        TempCalcDamage = BaseDamage & "+" & TempCalcDamage
                    Else
                        TempCalcDamage = BaseDamage & TempCalcDamage
                    End If
                Else
                    ' Numeric adders are appended with their sign, e.g. an adder of -1 on "2d"
                    ' gives "2d-1". The bonus text, substitutions and text functions are applied
                    ' after that and before CalcDamage.
                    If CharDamageAdder <> 0 Then
                        If CharDamageAdder < 0 Then
                            BaseDamage = BaseDamage & CStr(CharDamageAdder)
                        Else
                            BaseDamage = BaseDamage & "+" & CStr(CharDamageAdder)
                        End If
                    End If
                    BaseDamage = BaseDamage & BaseDamageObjectADString
                    Call privCalcCharDamageSpecialCaseSubs(BaseDamage, J)
                    BaseDamage = TextFunctionSolver(BaseDamage, Me)
                    ' IK = -1 marks a result that will be split into dice and adds and normalised
                    ' below; IK = 0 keeps the text as it stands.
                    IK = -1
                    If SpecNoCalcDamage Then
                        TempCalcDamage = BaseDamage
                        IK = 0
                    Else
                        TempCalcDamage = CalcDamage(BaseDamage, Me, J)
                        If Left(TempCalcDamage, 2) = "0d" And Noike Then ' was wrapped in a no() and must have conks inserted
                            TempCalcDamage = Mid(TempCalcDamage, 3)
                            If TempCalcDamage = "" Then TempCalcDamage = "0"
                        End If
                        ' A "0d" result from a non-empty base is reduced to its adds and kept as
                        ' text rather than rebuilt as dice.
                        If Left(TempCalcDamage, 2) = "0d" And BaseDamage <> "" Then
                            TempCalcDamage = Mid(TempCalcDamage, 3)
                            IK = 0
                        End If
                    End If
                End If

                PlusCap = InStr(1, TempCalcDamage, "d")
                If PlusCap > 0 And IK = -1 Then
                    SingleDice = Solver(Left(TempCalcDamage, PlusCap - 1), Me)
                    SinglePlus = Solver(Mid(TempCalcDamage, PlusCap + 1), Me)
                    ' Dice/adds conversion: for each break reached, whole multiples of the break
                    ' add dice and subtract adds. With a break of 4 that adds 1 die and subtracts
                    ' 4, adds of 9 give dnf 2, so +2 dice and 1 add left. Breaks are applied in
                    ' list order, each seeing the adds left by the previous one.
                    If MyOwner.Settings.UseDiceAddsConversion AndAlso MyOwner.DamageBreaks.Count > 0 Then
                        For K As Integer = 0 To MyOwner.DamageBreaks.Count - 1
                            If SinglePlus >= MyOwner.DamageBreaks(K).Break Then
                                Dim dnf As Integer = SinglePlus \ MyOwner.DamageBreaks(K).Break
                                SingleDice += MyOwner.DamageBreaks(K).AddDice * dnf
                                SinglePlus -= MyOwner.DamageBreaks(K).Subtract * dnf
                            End If
                        Next K
                    End If
                    ' The maxdam cap limits dice first. More dice than the cap takes the cap
                    ' exactly, while equal dice only trims the adds: a cap of 3d+2 turns 4d+1 into
                    ' 3d+2 and 3d+5 into 3d+2.
                    If TempDam1 > 0 Then
                        If SingleDice > TempDam1 Then
                            SingleDice = TempDam1
                            SinglePlus = TempPlus
                        ElseIf SingleDice = TempDam1 Then
                            If SinglePlus > TempPlus Then
                                SinglePlus = TempPlus
                            End If
                        End If
                    End If
                    ' Adds are written with an explicit sign, so 2 dice with -1 give "2d-1", and
                    ' zero adds give just "2d".
                    If SinglePlus > 0 Then
                        TempDamageString = SingleDice & "d+" & SinglePlus
                    ElseIf SinglePlus = 0 Then
                        TempDamageString = SingleDice & "d"
                    Else
                        TempDamageString = SingleDice & "d" & SinglePlus
                    End If
                Else
                    TempDamageString = TempCalcDamage
                End If

                ' The stripped prefix is restored unless the result already begins with it; for
                ' "slam", a "+" is inserted when the result has no leading sign.
                If TextSlamJunk <> "" Then
                    If Left(TempDamageString, 1) <> TextSlamJunk Then
                        If Left(TempDamageString, 1) <> "+" And Left(TempDamageString, 1) <> "-" And LCase(TextSlamJunk) = "slam" Then ' must put in the plus
                            TempDamageString = TextSlamJunk & "+" & TempDamageString
                        Else
                            TempDamageString = TextSlamJunk & TempDamageString
                        End If
                    End If
                End If
                ' Results are joined with "|" in damage-mode order, so chardamage and dmg stay
                ' parallel to the damage tag.
                If AdjustedBaseDamageString = "" Then
                    AdjustedBaseDamageString = TempDamageString
                Else
                    AdjustedBaseDamageString = AdjustedBaseDamageString & "|" & TempDamageString
                End If
                If BaseDamageString = "" Then
                    BaseDamageString = CurrentCalcDamage
                Else
                    BaseDamageString = BaseDamageString & "|" & CurrentCalcDamage
                End If
            Next J

            TagItem("chardamage") = AdjustedBaseDamageString
            TagItem("dmg") = BaseDamageString
        Else
            DeleteTag("chardamage")
            DeleteTag("dmg")
        End If

        ' AdjustedBaseDamageString stays empty in the delete branch, so removing a previously set
        ' chardamage also marks the trait Dirty.
        If AdjustedBaseDamageString <> CharDamage Then Me.Dirty = True
    End Sub
    ''' <summary>
    ''' does the substitutions for %curmode and $modetag(*) for the mini version of the routine
    ''' </summary>
    ''' <param name="Incoming"></param>
    ''' <param name="CurMode"></param>
    ''' <param name="ModeNum"></param>
    ''' <remarks></remarks>
    Private Sub privCalcCharDamageSpecialCaseSubs(ByRef Incoming As String, ByVal CurMode As Mode, ByVal ModeNum As Integer)
        Dim ATag As String
        Dim PMatc As Integer
        Dim work As String

        Dim LeftPart As String
        Dim RightPart As String
        Dim MidPart As String
        Dim Q As Integer

        work = Incoming

        ' Every "%curmode", in any letter case, is replaced by the mode number; 8 is the length of
        ' the token, so Mid resumes just past it.
        Q = InStr(1, LCase(work), "%curmode")
        While Q <> 0
            LeftPart = Left(work, Q - 1)
            RightPart = Mid(work, Q + 8)
            MidPart = "" & ModeNum
            work = LeftPart & MidPart & RightPart
            Q = InStr(Q + 1, LCase(work), "%curmode")
        End While
        ' now do the $modetag(pararms)
        Q = InStr(LCase(work), "$modetag(")
        ' Each "$modetag(name)" is replaced by that tag's value on the given Mode. 9 is the length
        ' of "$modetag(", and PMatch2's result is used as the position of the closing parenthesis,
        ' so "$modetag(radius)x" becomes the radius value followed by x.
        While Q <> 0
            LeftPart = Left(work, Q - 1)
            RightPart = Mid(work, Q + 9)
            PMatc = PMatch2(RightPart, MatchContainers.BracesParensQuotes)
            ' When no closing match is found, the text is left as is and the search moves on from
            ' the next character.
            If PMatc > 0 Then
                ATag = Left(RightPart, PMatc - 1)
                RightPart = Mid(RightPart, PMatc + 1)

                ' replace $tag by its value
                MidPart = CurMode.TagItem(ATag)
                'Put the new work together, add the remainder of the string.
                work = LeftPart & MidPart & RightPart
            End If
            Q = InStr(Q + 1, LCase(work), "$modetag(")
        End While
        Incoming = work
    End Sub
    ''' <summary>
    ''' does the substitutions for %curmode and $modetag(*)
    ''' </summary>
    ''' <param name="Incoming"></param>
    ''' <param name="CurMode"></param>
    ''' <remarks></remarks>
    Private Sub privCalcCharDamageSpecialCaseSubs(ByRef Incoming As String, ByVal CurMode As Integer)
        Dim ATag As String
        Dim PMatc As Integer
        Dim work As String

        Dim LeftPart As String
        Dim RightPart As String
        Dim MidPart As String
        Dim Q As Integer

        work = Incoming

        Q = InStr(1, LCase(work), "%curmode")
        While Q <> 0
            LeftPart = Left(work, Q - 1)
            RightPart = Mid(work, Q + 8)
            ' Same substitutions as the Mode overload, except the tag is looked up through
            ' DamageModeTagItem by damage mode number, which is also the value %curmode becomes.
            MidPart = "" & CurMode
            work = LeftPart & MidPart & RightPart
            Q = InStr(Q + 1, LCase(work), "%curmode")
        End While
        ' now do the $modetag(pararms)
        Q = InStr(LCase(work), "$modetag(")
        While Q <> 0
            LeftPart = Left(work, Q - 1)
            RightPart = Mid(work, Q + 9)
            PMatc = PMatch2(RightPart, MatchContainers.BracesParensQuotes)
            If PMatc > 0 Then
                ATag = Left(RightPart, PMatc - 1)
                RightPart = Mid(RightPart, PMatc + 1)

                ' replace $tag by its value
                MidPart = DamageModeTagItem(CurMode, ATag)
                'Put the new work together, add the remainder of the string.
                work = LeftPart & MidPart & RightPart
            End If
            Q = InStr(Q + 1, LCase(work), "$modetag(")
        End While
        Incoming = work
    End Sub
    ''' <summary>
    ''' calc's the Character's location tag
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcCharLocation()
        Dim EMods As String = ""
        Dim CurMod As Boolean

        CurMod = False
        If HasBonusAffectingTag("location") Then CurMod = True

        Dim NoEMods As Boolean
        Dim CurrentLoc As String = TagItem("location")
        Dim JustLocation As String
        Dim AutoLocation As String

        ' Bonus text is collected only when a bonus targets location.
        If CurMod Then
            EMods = CalcApplicableTargetTagBonusString("location")
        End If
        ' A location containing "$", or one with bonus text, has the bonus text appended and goes
        ' through TextFunctionSolver. Otherwise the location is copied to charlocation, or the tag
        ' is removed when empty.
        If EMods <> "" OrElse InStr(1, CurrentLoc, "$") > 0 Then
            NoEMods = DoNoBase(EMods, CurrentLoc)
            JustLocation = CurrentLoc & EMods
            AutoLocation = TextFunctionSolver(JustLocation, Me)
            TagItem("charlocation") = AutoLocation
        ElseIf CurrentLoc <> "" Then
            TagItem("charlocation") = CurrentLoc
        Else
            DeleteTag("charlocation")
        End If
    End Sub
#End Region

#End Region

End Class
