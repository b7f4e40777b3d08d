Imports System.Collections.Specialized
Imports System.Text.RegularExpressions
Partial Public Class GCATrait
    Implements ITaggedObject
    Implements ICollectibleObject
    Implements IModifiableObject

#Region "Variables"


#Region "Copies of owned item"

#End Region

    'Temporary array of bonus strings used in bonus resolution

    'A flag used in the calculation of character stats. If set to true, then the character is updated after this item's scores are calculated.

#End Region

#Region "Properties and RunTagTests Replacement"
    ''' <summary>
    ''' Calculates the final damage_type(s) and stores it in the "CharDamType" tag.
    ''' </summary>
    ''' <remarks>1. If the "DamType" tag contains character tests or $, then the trait is checked for bonuses affecting it.</remarks>
    Private Sub privCalcCharDamType()
        Dim FinalBonusString As String = ""
        Dim CalculateThis As Boolean = False


        If HasBonusAffectingTag("damtype") Then CalculateThis = True

        Dim i As Integer, s As String, result As String
        Dim TempDamType As String = TagItem("damtype")
        ' The string is rebuilt only when a bonus targets damtype or the tag contains "$" or "@".
        ' Otherwise it is copied unchanged.
        If CalculateThis OrElse InStr(1, TempDamType, "$") > 0 OrElse InStr(1, TempDamType, "@") > 0 Then
            Dim DamModes(0) As String
            DamModes = ParseArray(TempDamType, "|", ParserMatch.Quotes)
            s = ""
            ' ParseArray results are read from index 1, so index i also selects the matching
            ' damage mode for bonus lookup.
            For i = 1 To UBound(DamModes)
                FinalBonusString = CalcApplicableModeTargetTagBonusString(i, "damtype")
                result = CalcDamType(i, DamModes(i), FinalBonusString)
                If i = 1 Then
                    s = result
                Else
                    s = s & "|" & result
                End If
            Next
            ' The result keeps one "|"-separated entry for each mode, in the same order as the
            ' source tag.
            TagItem("chardamtype") = s
        ElseIf TempDamType <> "" Then
            TagItem("chardamtype") = TempDamType
        Else
            DeleteTag("chardamtype")
        End If
    End Sub

    ''' <summary>
    ''' If location, but not coverage is present, coverage is calculated. If neither coverage or location are present, an error is recorded in the message log.
    ''' </summary>
    Private Sub privCalcFixLocation()
        Dim coveragestr As String = TagItem("coverage")
        Dim LocationStr As String = TagItem("location")
        Dim needcoverage As Boolean = False

        If LocationStr <> "" Then

            If coveragestr = "" Then
                needcoverage = True
            End If

            ' Entries written as "name(coverage)" are split apart. For example, "torso(3/6), arm"
            ' with no coverage tag gives location "torso, arm" and coverage "3/6, 6". When a
            ' coverage tag already exists, only the location text is rewritten.
            If InStr(LocationStr, "(") > 0 Then
                'Handle special location case and calculate the coverage and location strings.
                Dim templocations() As String
                Dim location_piece As String
                Dim sndx As Integer
                templocations = ParseArray(LocationStr, ",", ParserMatch.None)
                Dim tmpcoveragestr As String
                Dim TmpLocationStr As String
                Dim i As Integer
                tmpcoveragestr = "" : TmpLocationStr = "" : LocationStr = "" : coveragestr = ""
                For i = 1 To UBound(templocations)
                    location_piece = templocations(i)
                    sndx = InStr(location_piece, "(")
                    If sndx > 0 Then
                        LocationStr = Left(location_piece, sndx - 1).Trim

                        If needcoverage Then
                            coveragestr = Mid(location_piece, sndx + 1).Trim
                            coveragestr = RemoveFromEnd(coveragestr, ")", True)
                        End If
                    Else
                        LocationStr = location_piece
                        If needcoverage Then
                            ' A location with no explicit coverage counts as full coverage, 6.
                            coveragestr = "6"
                        End If
                    End If
                    If TmpLocationStr = "" Then
                        TmpLocationStr = LocationStr
                    Else
                        TmpLocationStr = TmpLocationStr & ", " & LocationStr
                    End If
                    If needcoverage Then
                        If tmpcoveragestr = "" Then
                            tmpcoveragestr = coveragestr
                        Else
                            tmpcoveragestr = tmpcoveragestr & ", " & coveragestr
                        End If
                    End If

                Next
                'Store the values back into the tags.
                TagItem("location") = TmpLocationStr
                If needcoverage Then TagItem("coverage") = tmpcoveragestr
            End If
        End If
        coveragestr = TagItem("coverage")
        LocationStr = TagItem("location")
    End Sub

    ''' <summary>
    ''' Calculates location, coverage, and locationcoverage tags.
    ''' </summary>
    Private Sub privCalcLocationCoverage()
        Dim coveragestr As String = TagItem("coverage")
        ' The location list is read from "charlocation", not "location", while the coverage list
        ' is read from "coverage".
        Dim tempstr As String = TagItem("charlocation")
        Dim locations() As String
        Dim coverages() As String
        If coveragestr = "" Then
            If tempstr = "" Then
                DeleteTag("locationcoverage")
            Else
                ' When there is no coverage, the location list is copied unchanged as the combined
                ' value.
                TagItem("locationcoverage") = TagItem("location")

            End If
            Exit Sub
        End If

        'If there is location coverage data, but no location data, then something went wrong. Report an error.
        If tempstr = "" Then
            ' A coverage tag with no locations cannot be paired, so any earlier combined value is
            ' removed rather than left stale.
            Notify(Me.FullName & ": Has a coverage() tag but no location() tag. Locationcoverage() not calculated.", Priority.None)
            DeleteTag("locationcoverage")
            Exit Sub

        End If

        'Get the location list and the coverage list (both stored as CSV).
        locations = ParseArray(tempstr, ",", ParserMatch.None)
        coverages = ParseArray(coveragestr, ",", ParserMatch.None)

        ' Locations and coverages are paired by position, so both lists must have the same number
        ' of entries.
        If UBound(locations) <> UBound(coverages) Then
            Notify(Me.FullName & ": Number of coverage() tag entries doesn't match number of location() tag entries. Locationcoverage() not calculated.", Priority.None)
            DeleteTag("locationcoverage")
            Exit Sub
        End If

        'Collect the sums for each location
        Dim cvrg As New Dictionary(Of String, Integer)
        Dim idvCvrg As New Dictionary(Of String, Boolean)
        Dim loc As New Collection
        Dim i As Integer
        Dim foundstr As Integer
        Dim temploc As String, tcvrg As String
        ' Entries are merged by lower-cased location name. The first spelling seen is kept for
        ' display, and a "*" on any entry marks the whole location.
        For i = 1 To UBound(locations)
            tempstr = locations(i).ToLower
            coveragestr = coverages(i)

            'Add a non duplicate entry to the location collection for the search function below.
            If Not loc.Contains(tempstr) Then
                loc.Add(locations(i), tempstr)
            End If
            If Not idvCvrg.ContainsKey(tempstr) Then
                idvCvrg.Add(tempstr, False)
            End If
            If Not cvrg.ContainsKey(tempstr) Then cvrg.Add(tempstr, 0)
            If coveragestr.EndsWith("*") Then
                idvCvrg(tempstr) = True
                coveragestr = RemoveFromEnd(coveragestr, "*", True)
            End If
            ' Only the part before "/" is counted, so "3/6" adds 3. An entry with no "/" counts as
            ' a full 6.
            foundstr = InStr(coveragestr, "/")
            If foundstr > 0 Then
                coveragestr = Left(coveragestr, foundstr - 1)
                cvrg(tempstr) += CInt(coveragestr)
            Else
                cvrg(tempstr) += 6
            End If
        Next
        Dim lstr As String = ""
        Dim tlstr As String = ""
        Dim tfstr As String = ""
        For Each kvp As KeyValuePair(Of String, Integer) In cvrg
            tempstr = kvp.Key
            Dim tmpvalue As Integer = kvp.Value
            tcvrg = ""
            temploc = loc.Item(tempstr)
            ' A total of 6 or more collapses to full coverage "1", or to "6/6*" when any entry for
            ' the location was starred. For example, "arm, Arm" with coverage "2/6, 3/6*" sums to
            ' 5 under the key "arm" and gives "5/6*" and "arm (5/6*)".
            If tmpvalue >= 6 Then
                tcvrg = "1"
                If idvCvrg(tempstr) Then
                    tcvrg = "6/6*"
                    temploc = temploc & " (6/6*)"
                End If
            Else
                tcvrg = tmpvalue.ToString & "/6"
                temploc = temploc & " (" & tmpvalue.ToString & "/6"
                If idvCvrg(tempstr) Then
                    tcvrg = tcvrg & "*"
                    temploc = temploc & "*"

                End If
                temploc = temploc & ")"
            End If

            If lstr = "" Then
                lstr = tcvrg
            Else
                lstr = lstr & ", " & tcvrg
            End If
            If tlstr = "" Then
                tlstr = loc.Item(tempstr)
            Else
                tlstr = tlstr & ", " & loc.Item(tempstr)
            End If
            If tfstr = "" Then
                tfstr = temploc
            Else
                tfstr = tfstr & ", " & temploc
            End If
        Next
        'Now, create the CSVs using the totals, and set the tags.
        If lstr <> "" Then
            TagItem("charcoverage") = lstr
        Else
            DeleteTag("charcovrrage")
        End If
        If tlstr <> "" Then

            TagItem("charlocation") = tlstr
        Else
            DeleteTag("charlocation")
        End If
        If tfstr <> "" Then

            TagItem("locationcoverage") = tfstr
        Else
            DeleteTag("locationcoverage")
        End If
    End Sub

    ''' <summary>
    ''' Calculates the Character's base Damage Block
    ''' </summary>
    ''' <remarks>Gets the DB or PD, adds deflect, then multiplies by bonus bulk multipliers, then stores result in "chardb" tag.</remarks>
    Private Sub privCalcCharDB()
        Dim ReducedMultiplier As Double
        Dim ReducedBonus As Double
        Dim CalculateDB As Boolean = False

        'Check to see if DB is being bonusized directly.
        If HasBonusAffectingTag("db") OrElse HasBonusAffectingTag("pd") Then CalculateDB = True

        'Find the character's DB/PD (use DB, then use deflect or PD (only one can work at a time)).
        Dim tempstr As String = TagItem("db")
        ' PD is used only when the trait has no DB tag.
        If tempstr = "" Then tempstr = TagItem("pd")

        'Calculate any bonuses affecting DB/PD
        If CalculateDB Then
            ReducedMultiplier = CalcApplicableTargetTagMult("db")
            ' Multipliers from "db" and "pd" bonuses compound, while their flat bonuses add.
            ReducedMultiplier = ReducedMultiplier * CalcApplicableTargetTagMult("pd")
            ReducedBonus = CalcApplicableTargetTagBonus("db")
            ReducedBonus = ReducedBonus + CalcApplicableTargetTagBonus("pd")
        Else
            ReducedMultiplier = 1
            ReducedBonus = 0
        End If

        ' Check for BonusAffectingTag for Deflect instead, since they are the same on a character.
        Dim CalculateDeflect As Boolean = False
        Dim DeflectValue As Double = Val(TagItem("chardeflect"))
        If DeflectValue <> 0 Then
            ReducedBonus += DeflectValue
            CalculateDeflect = True
        End If

        'If one or more db bonuses, or one or more deflect bonuses, then calculate the final value.
        If CalculateDB OrElse CalculateDeflect Then
            Dim curvalue As Double = Val(tempstr)
            ' The deflect value is added with the bonuses before multiplying. For example, DB 2,
            ' bonus 1, deflect 1 and multiplier 2 give (2 + 1 + 1) * 2 = 8.
            curvalue = (curvalue + ReducedBonus) * ReducedMultiplier
            TagItem("chardb") = curvalue
        ElseIf tempstr <> "" Then
            TagItem("chardb") = tempstr
        Else
            DeleteTag("chardb")
        End If

    End Sub

    ''' <summary>
    ''' Calculates the Character's base Damage Resistance
    ''' </summary>
    ''' <remarks>1. Checks for direct bonuses to DR and calculates them.
    ''' 2. Adds "Fortify".
    ''' 3. Multiplies by bulk multipliers</remarks>
    Private Sub privCalcCharDR()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim CalculateThis As Boolean = False

        If HasBonusAffectingTag("dr") Then CalculateThis = True

        Dim tempstr As String = TagItem("dr")
        If CalculateThis Then
            GetApplicableTargetTagBonuses("dr", FlatBonus, ReducedMultiplier, FinalBonusString)
        Else
            ReducedMultiplier = 1
            FlatBonus = 0
        End If
        ' Check for BonusAffectingTag for Fortify instead, since they are the same on a character.
        Dim CalculateFortify As Boolean = False
        Dim FortifyValue As Double = Val(TagItem("charfortify"))
        If FortifyValue <> 0 Then
            FlatBonus += FortifyValue
            CalculateFortify = True
        End If
        Dim i As Integer, location As String, result As Double, termstr As String, sepindx As Integer
        'If there is a bonus involving DR or fortify, then calculate final DR(s)
        If CalculateThis OrElse CalculateFortify Then
            FinalBonusString = tempstr
            Dim locations(0) As String
            locations = ParseArray(FinalBonusString, "/", ParserMatch.None)
            FinalBonusString = ""
            For i = 1 To UBound(locations)
                ' Each "/"-separated piece keeps any text after its leading integer. For example,
                ' pieces "3" and "2c" with flat bonus 1 and multiplier 2 become "8/6c".
                sepindx = FirstNonIntegerChar(locations(i))
                ' When a piece starts with text, the number part is empty and counts as 0, so the
                ' piece becomes the bonus times the multiplier followed by the text.
                If sepindx > 0 Then
                    location = Left(locations(i), sepindx - 1)
                    termstr = Mid(locations(i), sepindx)
                    result = Val(location)
                    result = (result + FlatBonus) * ReducedMultiplier
                    locations(i) = "" & result & termstr
                Else
                    result = Val(locations(i))
                    result = (result + FlatBonus) * ReducedMultiplier
                    locations(i) = "" & result
                End If
                If FinalBonusString = "" Then
                    FinalBonusString = locations(i)
                Else
                    FinalBonusString = FinalBonusString & "/" & locations(i)
                End If
            Next
            TagItem("chardr") = FinalBonusString
        ElseIf tempstr <> "" Then
            TagItem("chardr") = tempstr
        Else
            DeleteTag("chardr")
        End If

    End Sub

    ''' <summary>
    ''' Calculates the Character's Effective strength for each damage mode. Stores the Effective strength in "chareffectivest" as a damage mode delimited string.
    ''' </summary>
    ''' <remarks>Effective Lifting ST is a special case handled by the ST Calc function. If Effective Lifting ST is desired, it should be put in the "Damagebasedon" tag.</remarks>
    Private Sub privCalcCharEffectiveST()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim CalculateST As Boolean = False

        If HasBonusAffectingTag("effectivest") Then CalculateST = True

        Dim tempstr As String = TagItem("damage")
        Dim tempstr2 As String = TagItem("damagebasedon")
        Dim finalstr As String = ""
        If CalculateST OrElse tempstr <> "" OrElse tempstr2 <> "" Then
            Dim i As Integer
            Dim NoCalc As Integer
            For i = 1 To DamageModesCount()
                If CalculateST Then
                    GetApplicableModeTargetTagBonuses(i, "effectivest", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1
                    FlatBonus = 0
                End If

                ' A mode without damagebasedon falls back to the character's striking ST
                ' attribute.
                Dim tstr As String = DamageModeTagItem(i, "damagebasedon")
                If tstr = "" Then tstr = "ST:" & Owner.ActualStrikingSTAttributeUsed()
                NoCalc = DoNoBase(FinalBonusString, tstr)
                NoCalc = DoNoCalc(FinalBonusString)
                If NoCalc <> 0 Then
                    tstr = tstr & FinalBonusString
                    If i = 1 Then
                        finalstr = tstr
                    Else
                        finalstr = finalstr & "|" & tstr
                    End If
                Else
                    tstr = tstr & FinalBonusString
                    Dim ST As Double = Solver(tstr, Me)
                    ' The multiplier is applied before the flat bonus here, unlike DB and DR,
                    ' which add first. For example, ST 10 with multiplier 1.5 and flat bonus 2
                    ' gives 17.
                    ST = ST * ReducedMultiplier + FlatBonus 'Multiply Strength by multiplier bonuses and add flat bonuses.
                    If i = 1 Then
                        ' Str always uses "." as the decimal separator and pads positive numbers
                        ' with a leading space, which Trim removes.
                        finalstr = Trim(Str(ST))
                    Else
                        finalstr = finalstr & "|" & Trim(Str(ST))
                    End If
                End If
            Next
            TagItem("chareffectivest") = finalstr
        Else
            DeleteTag("chareffectivest")
        End If

    End Sub

    ''' <summary>
    ''' Calculates the attack/parry penalty for fencing weapons from the character's encumbrance level and stores the result in "charFencingPenalty" as "-(level)".
    ''' </summary>
    Private Sub privCalcFencingPenalties()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim level As Integer = 0

        Dim tempstr As String = ""
        Dim tempstr2 As String = TagItem("charfencingpenalty")
        'Check to see if the char has a fencing weapon.
        tempstr = TagItem("fencingweapon")
        If tempstr = "" Then
            Dim modeparrytag As String = ""
            With Modes.MeleeAttackModes
                For level = 1 To .Count
                    modeparrytag = .Mode(level).TagItem("parry")
                    ' A trait counts as a fencing weapon when any melee mode's parry ends in "F",
                    ' in either case. The first match is enough.
                    If modeparrytag.ToLower.EndsWith("f") Then
                        tempstr = "yes"
                        ' The tag is written before CreateAffectsLinks so that the call sees it.
                        TagItem("fencingweapon") = "char::enclevel"
                        Owner.CreateAffectsLinks(Me)
                        Exit For
                    End If
                Next
            End With
        End If
        'If no fencing weapon, then set the charFencingPenalty tag to "". Else, Check for "Fencing Penalty" bonuses and calculate the value for level, and store the result as a text string in charFencingPenalty
        If tempstr = "" Then
            ' Removing a penalty that was previously present also counts as a change.
            If tempstr2 <> "" Then Changed = True
            DeleteTag("charfencingpenalty")
            Exit Sub
        End If

        ReducedMultiplier = 1
        FlatBonus = 0
        GetApplicableTargetTagBonuses("fencingpenalty", FlatBonus, ReducedMultiplier, FinalBonusString)

        ' The loop above used level as its counter, so it is reset here from the encumbrance
        ' level.
        level = MyOwner.EncumbranceLevel
        ' Bonuses are applied only when encumbrance is above 0, so bonuses alone never create a
        ' penalty at no encumbrance.
        If level > 0 AndAlso (ReducedMultiplier <> 1 OrElse FlatBonus <> 0 OrElse FinalBonusString <> "") Then
            level = CInt(CalcTagValueWithBonuses(1, level.ToString, ReducedMultiplier, FlatBonus, FinalBonusString, False))
        End If
        ' Negative results are clamped to 0, and a result of 0 removes the tag instead of storing
        ' "-0". For example, encumbrance level 2 with no bonuses stores "-2".
        If level < 0 Then level = 0
        If level > 0 Then
            TagItem("charfencingpenalty") = "-" & level
            ' Changed is set only when the stored text differs from its earlier value, so an
            ' unchanged penalty does not trigger a character update.
            If tempstr2 <> Me.TagItem("charfencingpenalty") Then Changed = True
            BonusListCollection.Add("-" & level & " to attacks and parries of fencing weapons from encumbrance level", "")
        Else
            If tempstr2 <> "" Then Changed = True
            DeleteTag("charfencingpenalty")
        End If
    End Sub

    ''' <summary>
    ''' Applies bonuses to the "MinST" tag if necessary, and stores the result in "charMinST"
    ''' </summary>
    Private Sub privCalcCharMinST()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""

        Dim CalculateThis As Boolean = False

        Dim tempstr2 As String = TagItem("minst")
        ' Empty MinST returns early, so the copy branch below only ever sees a non-empty value.
        If tempstr2 = "" Then
            DeleteTag("charminst")
            Exit Sub
        End If

        'Check for "MinST" bonuses
        If HasBonusAffectingTag("minst") Then CalculateThis = True

        Dim i As Integer, newstr As String, finalstr As String
        If CalculateThis Then

            Dim MinStModes(0) As String
            MinStModes = ParseArray(tempstr2, "|", ParserMatch.Quotes)
            newstr = ""
            For i = 1 To UBound(MinStModes)
                GetApplicableModeTargetTagBonuses(i, "minst", FlatBonus, ReducedMultiplier, FinalBonusString)
                ' Any text after the number in each mode's value is kept.
                finalstr = CalcTagValueWithBonusesKeepingSuffixText(MinStModes(i), ReducedMultiplier, FlatBonus, FinalBonusString, 1, False)
                If i = 1 Then
                    newstr = finalstr
                Else
                    newstr = newstr & "|" & finalstr
                End If
            Next
            TagItem("charminst") = newstr
        Else
            If tempstr2 <> "" Then
                TagItem("charminst") = tempstr2
            Else
                DeleteTag("charminst")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calculates the Character's Parry value for each damage mode. Stores the Parry in "charParry" as a damage mode delimited string.
    ''' </summary>
    Private Sub privCalcCharParry()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim CalculateParry As Boolean = False

        If HasBonusAffectingTag("parry") Then CalculateParry = True

        Dim i As Integer
        Dim tempstr As String = TagItem("parry")
        Dim finalstr As String = ""
        Dim result As String
        ' Without a parry bonus, the raw parry tag is copied and CalcParry is not run.
        If CalculateParry Then
            Dim parryModes(0) As String
            parryModes = ParseArray(tempstr, "|", ParserMatch.Quotes)
            finalstr = ""
            For i = 1 To UBound(parryModes)
                If CalculateParry Then
                    GetApplicableModeTargetTagBonuses(i, "parry", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1
                    FlatBonus = 0
                End If
                result = CalcParry(i, parryModes(i), ReducedMultiplier, FlatBonus, FinalBonusString)
                If i = 1 Then
                    finalstr = result
                Else
                    finalstr = finalstr & "|" & result
                End If
            Next
            TagItem("charparry") = finalstr
        ElseIf tempstr <> "" Then
            TagItem("charparry") = tempstr

        Else
            DeleteTag("charparry")
        End If

    End Sub

    ''' <summary>
    ''' Applies "radius" bonuses if necessary and stores the value as a Character Mode delimited list in "charradius"
    ''' </summary>
    Private Sub privCalcCharRadius()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""

        Dim CalculateThis As Boolean = False

        If HasBonusAffectingTag("radius") Then CalculateThis = True

        Dim tempstr As String = TagItem("radius")
        If CalculateThis Then
            Dim Modes(0) As String, result As String, final As String
            Modes = ParseArray(tempstr, "|", ParserMatch.Quotes)
            final = ""
            Dim i As Integer
            For i = 1 To UBound(Modes)
                If CalculateThis Then
                    GetApplicableModeTargetTagBonuses(i, "radius", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1 : FlatBonus = 0
                End If
                ' No damagebasedon value is passed for radius, unlike range.
                result = CalcRange(Modes(i), ReducedMultiplier, FlatBonus, FinalBonusString, "") 'calculates for each character mode.
                If i = 1 Then
                    final = result
                Else
                    final = final & "|" & result
                End If
            Next
            TagItem("charradius") = final
        ElseIf tempstr <> "" Then
            TagItem("charradius") = tempstr
        Else
            DeleteTag("charradius")
        End If
    End Sub

    ''' <summary>
    ''' Calculates the character's range(s) as Character Mode delimited string in "charrangehalfdam". Stores delimited values for the different values (damage modes) in the field as separated by the "|" character.
    ''' </summary>
    Private Sub privCalcCharRange()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim tFlatBonus As Double, tReducedMultiplier As Double, tFinalBonusString As String = ""
        Dim CalculateThis As Boolean = False

        If HasBonusAffectingTag("rangehalfdam") Then CalculateThis = True

        Dim i As Integer
        Dim tempstr As String = TagItem("rangehalfdam")
        Dim finalstr As String

        ' Range is resolved through CalcRange for every mode even without bonuses, using each
        ' mode's damagebasedon.
        If CalculateThis OrElse tempstr <> "" Then

            Dim damagebasedon As String
            Dim Modes(0) As String
            Modes = ParseArray(tempstr, "|", ParserMatch.Quotes)
            Dim final As String = ""
            For i = 1 To UBound(Modes)
                If CalculateThis Then
                    GetApplicableModeTargetTagBonuses(i, "rangehalfdam", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1 : FlatBonus = 0
                End If
                damagebasedon = DamageModeTagItem(i, "damagebasedon")
                finalstr = CalcRange(Modes(i), ReducedMultiplier, FlatBonus, FinalBonusString, damagebasedon)
                If i = 1 Then
                    final = finalstr
                Else
                    final = final & "|" & finalstr
                End If
            Next
            TagItem("charrangehalfdam") = final
        Else
            DeleteTag("charrangehalfdam")
        End If

        'Handle "RangeMax"
        If HasBonusAffectingTag("rangemax") Then CalculateThis = True

        tempstr = TagItem("rangemax")

        If CalculateThis Then

            GetApplicableTargetTagBonuses("rangemax", tFlatBonus, tReducedMultiplier, tFinalBonusString)
        Else
            tReducedMultiplier = 1 : tFlatBonus = 0
        End If

        If CalculateThis OrElse tempstr <> "" Then

            Dim damagebasedon As String
            Dim Modes(0) As String
            Modes = ParseArray(tempstr, "|", ParserMatch.Quotes)
            Dim final As String = ""
            For i = 1 To UBound(Modes)
                If CalculateThis Then
                    GetApplicableModeTargetTagBonuses(i, "rangemax", tFlatBonus, tReducedMultiplier, tFinalBonusString)
                Else
                    tReducedMultiplier = 1 : tFlatBonus = 0
                End If
                damagebasedon = DamageModeTagItem(i, "damagebasedon")
                finalstr = CalcRange(Modes(i), tReducedMultiplier, tFlatBonus, tFinalBonusString, damagebasedon)
                If i = 1 Then
                    final = finalstr
                Else
                    final = final & "|" & finalstr
                End If
            Next
            TagItem("charrangemax") = final
        Else
            DeleteTag("charrangemax")
        End If

    End Sub

    ''' <summary>
    ''' Calculates the character's reach(es) as Character Mode delimited string in "charreach". Stores delimited values for the different values (damage modes). in the field as separated by the "|" character.
    ''' </summary>
    Private Sub privCalcCharReach()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim CalculateThis As Boolean = False

        If HasBonusAffectingTag("reach") Then CalculateThis = True

        Dim tempstr As String = TagItem("reach")
        Dim tempstr2 As String = TagItem("reachbasedon")
        ' Reach is calculated when only reachbasedon is set, so each mode can derive its reach
        ' from that basis.
        If CalculateThis OrElse (tempstr <> "" OrElse tempstr2 <> "") Then
            Dim finalstr As String
            Dim i As Integer
            Dim Modes(0) As String
            Dim ModeType As String
            Modes = ParseArray(tempstr, "|", ParserMatch.Quotes)
            Dim final As String = ""
            For i = 1 To UBound(Modes)

                If CalculateThis Then
                    GetApplicableModeTargetTagBonuses(i, "reach", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1 : FlatBonus = 0
                End If
                ' The basis is read for each damage mode and can differ between modes.
                ModeType = DamageModeTagItem(i, "reachbasedon")
                finalstr = CalcReach(i, Modes(i), ReducedMultiplier, FlatBonus, FinalBonusString, False, ModeType)
                If i = 1 Then
                    final = finalstr
                Else
                    final = final & "|" & finalstr
                End If

            Next
            TagItem("charreach") = final
        ElseIf tempstr <> "" Then
            TagItem("charreach") = tempstr
        Else
            DeleteTag("charreach")
        End If
    End Sub

    ''' <summary>
    ''' Calculates the Character's Shots for each character mode. Stores the value in "charshots" as a character mode delimited string.
    ''' </summary>
    Private Sub privCalcCharShots()
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim CalculateThis As Boolean = False

        If HasBonusAffectingTag("shots") Then CalculateThis = True

        Dim i As Integer
        Dim tempstr As String = TagItem("shots")
        Dim finalstr As String
        If CalculateThis Then
            Dim shotsModes(0) As String
            shotsModes = ParseArray(tempstr, "|", ParserMatch.Quotes)
            Dim shotsstring As String = ""
            For i = 1 To UBound(shotsModes)
                If CalculateThis Then
                    GetApplicableModeTargetTagBonuses(i, "shots", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1 : FlatBonus = 0
                End If
                ' Any text after the number in each mode's value is kept.
                finalstr = CalcTagValueWithBonusesKeepingSuffixText(shotsModes(i), ReducedMultiplier, FlatBonus, FinalBonusString, 0, False)
                If i = 1 Then
                    shotsstring = finalstr
                Else
                    shotsstring = shotsstring & "|" & finalstr
                End If
            Next
            TagItem("charshots") = shotsstring
        ElseIf tempstr <> "" Then
            TagItem("charshots") = tempstr
        Else
            DeleteTag("charshots")
        End If
    End Sub

    ''' <summary>
    ''' Calculates a block score for each mode from the skill that mode uses, plus any shield score
    ''' and shield DB, and stores it in that mode's "charblockscore" tag. Only traits with a "db"
    ''' tag are processed.
    ''' </summary>
    Private Sub privCalcCharBlockScore()
        Dim s As String
        Dim blockscore As Integer
        Dim FlatBonus As Double, ReducedMultiplier As Double, FinalBonusString As String = ""
        Dim finalstr As String
        Dim skillscore As Integer = 0
        Dim chartrait As GCATrait
        Dim CurMode As Mode
        Dim blockstr As String = ""
        Dim CalculateThis As Boolean = False
        Dim dbstr As String = TagItem("charblockscore")
        Dim SkillName As String = TagItem("db")
        If SkillName = "" Then Exit Sub
        ' A missing or non-numeric chardb counts as 0.
        Dim tempdb As Integer = CInt(Val(TagItem("chardb")))
        Dim dbiscalculated As Boolean = False
        Dim DbValue As Integer = 0

        ' The score of the character's "Block" item, when one exists, is added to every mode's
        ' block score.
        Dim ShieldIndx As Integer = MyOwner.ItemPositionByNameAndExt("Block", 1, 0)
        If ShieldIndx > 0 Then DbValue = CInt(MyOwner.Items(ShieldIndx).Score)

        If HasBonusAffectingTag("blockscore") Then CalculateThis = True

        Dim i As Integer

        For i = 1 To Modes.Count

            CurMode = Modes.Mode(i)
            If CurMode Is Nothing Then Continue For
            With CurMode
                skillscore = CInt(Val(.TagItem("charskillscore")))
                blockscore = 0
                s = .TagItem("charskillusedkey")
                ' A mode with no skill key starts from a block score of 0 before the shield
                ' additions.
                If s <> "" Then
                    chartrait = MyOwner.Items(s)
                    ' A mode whose skill key no longer resolves to a trait loses its block score,
                    ' and the other modes are still processed.
                    If chartrait Is Nothing Then
                        .DeleteTag("charblockscore") : Continue For
                    End If
                    blockstr = chartrait.TagItem("blockat")
                    If blockstr <> "" Then
                        ReplaceAll(blockstr, "%level", skillscore)
                        blockscore = CInt(Solver(blockstr, chartrait))
                        Dim currentblocklevel As Integer = CInt(Val(chartrait.TagItem("blocklevel")))
                        currentblocklevel -= DbValue
                        ' Net effect of this adjustment: blockscore becomes the skill's blocklevel
                        ' minus the shield score, so once DbValue is added below, the total equals
                        ' the skill's own blocklevel rather than the blockat result.
                        If blockscore <> currentblocklevel Then
                            blockscore += (currentblocklevel - blockscore)
                        End If
                    Else
                        ' The default block is half the skill level, rounded down, plus 3. For
                        ' example, skill 12 gives 9.
                        blockstr = "@int(%level/2)+3"

                        ReplaceAll(blockstr, "%level", skillscore)
                        blockscore = CInt(Solver(blockstr, chartrait))
                    End If
                End If
                blockscore += DbValue
                ' The shield DB is added only when the character's DefenseBonus is 0 or less.
                If Owner.DefenseBonus <= 0 Then
                    If tempdb > 0 Then
                        dbiscalculated = True
                    End If
                    blockscore += tempdb
                End If
                finalstr = blockscore.ToString
                If CalculateThis Then

                    GetApplicableModeTargetTagBonuses(i, "blockscore", FlatBonus, ReducedMultiplier, FinalBonusString)
                Else
                    ReducedMultiplier = 1
                    FlatBonus = 0
                End If
                ' Bonuses are applied to the block score for each mode separately.
                s = CalcTagValueWithBonuses(i, finalstr, ReducedMultiplier, FlatBonus, FinalBonusString, False)
                .TagItem("charblockscore") = s
            End With
        Next
        If dbiscalculated Then
            s = "Block score includes +" & tempdb & " from 'shield DB'."
            BonusListCollection.Add(s, "")
        End If
        If dbstr <> TagItem("charblockscore") Then
            Changed = True
        End If

    End Sub
#End Region
End Class
