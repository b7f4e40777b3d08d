Imports GCA5Engine

Partial Public Class usrSimpleEditArea
    Inherits UserControl

    ''' <summary>
    ''' The builder is taken out of pnlBBcontent before the gives tag is rebuilt, because the
    ''' rebuild reads every builder still in that panel. Reversing the steps would keep the deleted
    ''' bonus's text in the tag. A builder with no bonus is still removed from view.
    ''' </summary>
    Private Sub BonusBuilderDelete(sender As usrBonusBuilder)
        ' remove this bonus
        If sender Is Nothing Then Exit Sub

        Dim aBonus As Bonus = sender.Bonus
        ' Flag, push the recalc, then clear the links: these are the same first steps
        ' BonusBuilderChanged takes, so keep the two in step.
        If aBonus IsNot Nothing Then
            ' remove this bonus's affect
            aBonus.IgnoreMe = True
            pItem.Owner.PushRecalcBonus(aBonus)
            pItem.Owner.ClearBonusAffectsLinks(aBonus)
            ' The key check means a bonus that is no longer in the owner's list is simply skipped
            ' here.
            If pItem.Owner.Bonuses.Contains(aBonus.CollectionKey) Then
                pItem.Owner.Bonuses.Remove(aBonus.CollectionKey)
            End If
            pItem.Owner.PushTrickle(pItem)
        End If

        ' remove from view
        pnlBBcontent.Controls.Remove(sender)

        ' rebuild the "gives" tag
        RebuildGivesFromBuilders()

        ' update the display
        RefreshDisplay()

    End Sub

    ''' <summary>
    ''' The order is remove, recalculate, then re-link. Old links are cleared before Calculate, so
    ''' the new links are created from the new result, and a recalc is pushed both before and after.
    ''' A builder with no bonus leaves the tag and the display untouched.
    ''' </summary>
    Private Sub BonusBuilderChanged(sender As usrBonusBuilder)
        ' change this bonus
        If sender Is Nothing Then Exit Sub

        Dim aBonus As Bonus = sender.Bonus
        If aBonus Is Nothing Then Exit Sub

        ' remove affect
        aBonus.IgnoreMe = True
        pItem.Owner.PushRecalcBonus(aBonus)
        pItem.Owner.ClearBonusAffectsLinks(aBonus)

        ' recalculate
        aBonus.Calculate()

        ' reaffect
        pItem.Owner.CreateBonusAffectsLinks(aBonus)
        pItem.Owner.PushRecalcBonus(aBonus)
        pItem.Owner.PushTrickle(pItem)

        ' rebuild the "gives" tag
        RebuildGivesFromBuilders()

        ' update the display
        RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Every control in pnlBBcontent is cast to usrBonusBuilder and its Bonus read, so the panel
    ''' must hold only builders that have a bonus. Texts are joined in panel order with ", ": "+1 to
    ''' ST" and "+2 to DX" give "+1 to ST, +2 to DX", and an empty panel gives "".
    ''' </summary>
    Private Sub RebuildGivesFromBuilders()
        ' steps through each builder & rebuilds the "gives" field from the contents

        Dim newGives As String = ""
        Dim found As usrBonusBuilder

        ' step through each builder in the flow layout
        For Each found In Me.pnlBBcontent.Controls
            ' add the bonus text
            ' if first one added, don't add a delimiter
            If newGives = "" Then
                newGives = found.Bonus.FullBonusText
            Else
                ' add a comma and bonus text to add
                newGives = newGives & ", " & found.Bonus.FullBonusText
            End If

        Next

        ' set the tag
        pItem.TagItem("gives") = newGives

    End Sub

    Public Sub RefreshDisplay()
        Dim aBonus As Bonus
        Dim J As Integer
        Dim aChar As GCACharacter

        Dim StoredActive As Control
        Dim AutoScrollPos As Point
        Dim foundber As Integer
        Dim found As String
        Dim AttackNumColor As New Color

        Dim NameStr As String
        Dim LocStr As String
        Dim NoteStr As String

        Dim TmpGives As New Text.StringBuilder
        Dim CombinedGives As String = ""
        Dim Parse As New Parser
        Dim TextLocation As Integer

        Dim tmpTrait As GCATrait

        Dim tmp As String
        Dim cnt As Integer
        Dim StrVal As Boolean
        Dim NoDisads As Boolean
        Dim AnswerVal As Double

        ' Within this method this local Boolean hides the control's own Visible property, so every
        ' use of Visible below reads and writes the local flag, not the control.
        Dim Visible As Boolean
        Dim InheritsBasic As Boolean


        ' get the details of the trait
        tmpTrait = pItem

        cnt = 0
        ' if nothing selected then don't redraw
        If tmpTrait Is Nothing Then Exit Sub

        ' find owner
        aChar = modHelperFunctions.RootOwnerChar(pItem)

        ' rebuild the modifier summary if needed
        AppliedMods.ReBuildCharItems()

        ' The focused control is saved before the many Top and Visible changes, so focus can be
        ' put back at the end.
        StoredActive = Me.ActiveControl
        AutoScrollPos = Me.pnlEditArea.AutoScrollPosition

        ' show / hide the Bonus Builder dependant on the trait type there is
        RefreshBonusBuilder()

        ' the following traits should not be saved
        If (tmpTrait.ItemType = TraitTypes.iTemplateTrait) Then
            ' Template traits get no save button.
            btnSave.Hide()
        Else
            btnSave.Show()
        End If

        ' populate the screen items
        txtName.Text = tmpTrait.Name
        txtNameExt.Text = tmpTrait.NameExt
        txtTL.Text = tmpTrait.TagItem("tl")

        ' For attributes the level box shows Score, and lblLevelName is not updated.
        If tmpTrait.ItemType = TraitTypes.iCharacterAttribute Then
            txtLevel.Text = CStr(tmpTrait.Score)
        Else
            txtLevel.Text = CStr(tmpTrait.Level)
            lblLevelName.Text = tmpTrait.LevelName
            ' A level name that only repeats the number is not shown, for example level 3 with the
            ' name "3".
            If ((txtLevel.Text) = (lblLevelName.Text)) Then lblLevelName.Text = ""
        End If


        txtPoints.Text = CStr(tmpTrait.Points)
        txtFamiliarities.Text = tmpTrait.TagItem("familiarities")

        ' .NET RTF box
        rtfUserNotes.RTF = modHelperFunctions.RTFGetRTF(tmpTrait.TagItem("usernotes"), True, "")

        rtfDescription.RTF = modHelperFunctions.RTFGetRTF(tmpTrait.TagItem("description"), True, "")

        txtPage.Text = tmpTrait.TagItem("page")

        txtDefaultEdit.Text = tmpTrait.TagItem("default")
        txtDefaultedFrom.Text = tmpTrait.TagItem("deffrom")

        ' display attribute dependant on whether it is a trait or attribute
        If tmpTrait.ItemType = TraitTypes.iCharacterAttribute Then

            pnlAttributeDisplay.Show()

            ' check if should show in main window
            If tmpTrait.TagItem("mainwin") = "" Then
                ' An empty mainwin tag unchecks the box and makes the text read-only.
                chkMainWin.Checked = False
                txtMainWin.Text = tmpTrait.TagItem("mainwin")
                txtMainWin.ReadOnly = True
            Else
                chkMainWin.Checked = True
                txtMainWin.Text = tmpTrait.TagItem("mainwin")
                txtMainWin.ReadOnly = False
            End If

            'check if should display in box
            If tmpTrait.TagItem("display").ToLower() = "no" Then
                ' Only "no", in any case, unchecks the box; an empty tag leaves it checked.
                chkDisplayAdditional.Checked = False
            Else
                chkDisplayAdditional.Checked = True
            End If

        Else

            pnlAttributeDisplay.Hide()

        End If

        ' set Armor view
        If (tmpTrait.TagItem("chardr") <> "") OrElse (tmpTrait.TagItem("chardb") <> "") Then

            ' settings have allowed showing the "original armor" part of the DR screen
            If ShowAllFields Then
                ' The original-armor panel needs ShowAllFields. The current-armor panel below is
                ' shown whenever chardr or chardb has a value.
                pnlArmor.Visible = True

                lblArmor.BackColor = EngineConfig.SystemBoxColors.CharacterTraitColors(11).HeaderBackColor
                lblArmor.ForeColor = EngineConfig.SystemBoxColors.CharacterTraitColors(11).HeaderForeColor
                lblArmorBottom.BackColor = EngineConfig.SystemBoxColors.CharacterTraitColors(11).HeaderBackColor


                ' set the page
                txtLocation.Text = tmpTrait.TagItem("location")


                txtDR.Text = tmpTrait.TagItem("dr")
                txtDRNotes.Text = tmpTrait.TagItem("drnotes")
                txtDB.Text = tmpTrait.TagItem("db")

                ' start placing the items in the panel at the correct locations
                ' place from top down, accounting for if something is invisible
                cnt = 0

                ' if specified, show help
                If ShowDRHelp Then
                    bbDamageTypes.Visible = True
                    tmp = ""
                    tmp &= "You can indicate split armor values using a / when different protection is provided against different types of damage. "
                    tmp &= "[p][spacer]"
                    tmp &= "For example: [color=green]8/5imp/3cr[/color] to indicate that the armor provides DR 8 against everything except impaling at DR 5 "
                    tmp &= "and crushing at DR 3."
                    tmp &= "[p][spacer]"
                    tmp &= "To provide different protection at different locations, separate the DR groups by commas, "
                    tmp &= "and have those groups match the Locations that are specified. You must specify DR for each group created by the commas, "
                    tmp &= "but the last DR group will apply to any remaining Locations specified."
                    tmp &= "[p][spacer]"
                    tmp &= "[b]aff :[/b] affliction [tab][b]burn :[/b] burning [tab][b]cor :[/b] corrosion"
                    tmp &= "[p]"
                    tmp &= "[b]cr :[/b] crushing [tab][b]cut :[/b] cutting [tab][b]fat :[/b] fatigue "
                    tmp &= "[p]"
                    tmp &= "[b]imp :[/b] impaling [tab][b]pi :[/b] piercing [tab][b]tox :[/b] toxic"

                    ' replace in the bbcodes
                    modTools.ReplaceAll(tmp, "[b]", "[color=blue]")
                    ' Bold tags become blue color tags, so no [b] reaches the box.
                    modTools.ReplaceAll(tmp, "[/b]", "[/color]")

                    bbDamageTypes.Padding = New Padding(3)

                    bbDamageTypes.BackColor = System.Drawing.SystemColors.Info
                    ' Tab width scales with the font from 50 at 8.25 pt. Int drops the fraction,
                    ' so 9.75 pt gives 59 and 12 pt gives 72.
                    bbDamageTypes.TabSpacing = Int(50 * Me.Font.Size / 8.25)
                    bbDamageTypes.ParagraphSpacingFactor = 1
                    bbDamageTypes.Text = tmp
                    ' txtDRNotes goes below the help box when it is shown, otherwise below txtDR.
                    cnt = bbDamageTypes.Bottom + bbDamageTypes.Margin.Bottom + txtDRNotes.Margin.Top
                Else
                    bbDamageTypes.Visible = False
                    cnt = txtDR.Bottom + txtDR.Margin.Bottom + txtDRNotes.Margin.Top
                End If

                ' txtDRNotes
                txtDRNotes.Top = cnt

                ' Order matters here. txtDB is placed from txtDRNotes.Bottom, lblArmorBottom from
                ' txtDB.Bottom, and the panel height from lblArmorBottom.Bottom, so each Top must
                ' be set before the next one reads it.
                txtDB.Top = txtDRNotes.Bottom + txtDRNotes.Margin.Bottom + txtDB.Margin.Top

                ' lblDRNotes
                lblDRNotes.Top = txtDRNotes.Top + 3

                ' lblDB
                lblDB.Top = txtDB.Top + 3

                ' lblArmorBottom
                lblArmorBottom.Top = txtDB.Bottom + txtDB.Margin.Bottom + lblArmorBottom.Margin.Top

                ' pnlArmor
                pnlArmor.ClientSize = New Drawing.Size(pnlArmor.ClientSize.Width, lblArmorBottom.Bottom + 1)

            Else
                ' settings have not allowed the "original armor" part of the DR section to show
                pnlArmor.Visible = False
            End If

            ' both shown or not
            ' set the Character's armor details
            pnlArmorCurrent.Visible = True

            lblArmorCurrent.BackColor = EngineConfig.SystemBoxColors.CharacterTraitColors(11).HeaderBackColor
            lblArmorCurrent.ForeColor = EngineConfig.SystemBoxColors.CharacterTraitColors(11).HeaderForeColor
            lblArmorBottomCurrent.BackColor = EngineConfig.SystemBoxColors.CharacterTraitColors(11).HeaderBackColor

            ' These three flags are reused as row switches for the current-armor panel. NoDisads
            ' stays True only with a charlocation value, Visible only with at least one DR note,
            ' and InheritsBasic only with a chardb value.
            Visible = True
            InheritsBasic = True
            NoDisads = True

            ' lblLocationCurrent, txtLocationCurrent
            If tmpTrait.TagItem("charlocation") = "" Then
                NoDisads = False
            Else
                ' location is present
            End If

            ' lblDRNotesCurrent, ahlDRNotesCurrent
            If tmpTrait.DRNotesCount() = 0 Then
                Visible = False
            Else
                ' at least one is present
            End If

            ' lblDBCurrent, txtDBCurrent
            If tmpTrait.TagItem("chardb") = "" Then
                InheritsBasic = False
            Else
                ' it is present
            End If

            txtLocationCurrent.Text = tmpTrait.TagItem("charlocation")
            txtDRCurrent.Text = tmpTrait.TagItem("chardr")

            ' step through each DR
            tmp = ""
            For cnt = 1 To tmpTrait.DRNotesCount()
                NoteStr = tmpTrait.DRNote(cnt)

                ' strip quotes of items, braces don't matter
                modTools.RemoveQuotes(NoteStr)
                modTools.RemoveBraces(NoteStr)
                tmp = tmp & NoteStr & vbCrLf
            Next
            ' trim end
            tmp = modTools.RemoveFromEnd(tmp, vbCrLf, True)


            ahlDRNotesCurrent.Text = tmp
            ' BBCode
            If ShowDRHelp Then
                tmp = ""

                tmp &= "[b]aff :[/b] affliction [tab][b]burn :[/b] burning [tab][b]cor :[/b] corrosion"
                tmp &= "[p]"
                tmp &= "[b]cr :[/b] crushing [tab][b]cut :[/b] cutting [tab][b]fat :[/b] fatigue "
                tmp &= "[p]"
                tmp &= "[b]imp :[/b] impaling [tab][b]pi :[/b] piercing [tab][b]tox :[/b] toxic"

                ' replace in the bbcodes
                modTools.ReplaceAll(tmp, "[b]", "[color=blue]")
                modTools.ReplaceAll(tmp, "[/b]", "[/color]")

                bbDamageTypesCurrent.Padding = New Padding(3)

                bbDamageTypesCurrent.BackColor = System.Drawing.SystemColors.Info
                bbDamageTypesCurrent.TabSpacing = Int(50 * Me.Font.Size / 8.25)
                bbDamageTypesCurrent.ParagraphSpacingFactor = 1
                bbDamageTypesCurrent.Text = tmp
            End If

            txtDBCurrent.Text = tmpTrait.TagItem("chardb")

            ' start off the top of the panel and just move down
            ' lblArmorCurrent, lblArmorBottomCurrent will always be visible
            cnt = 0
            ' From here cnt is the next free y position. Each shown row goes at cnt plus its top
            ' margin, then cnt moves to its bottom plus its bottom margin. Hidden rows keep their
            ' old Top and take no space.
            cnt = lblArmorCurrent.Bottom + lblArmorCurrent.Margin.Bottom

            ' lblLocationCurrent, txtLocationCurrent
            If NoDisads Then
                txtLocationCurrent.Visible = True
                lblLocationCurrent.Visible = True
                txtLocationCurrent.Top = cnt + txtLocationCurrent.Margin.Top
                cnt = txtLocationCurrent.Bottom + txtLocationCurrent.Margin.Bottom
            Else
                txtLocationCurrent.Visible = False
                lblLocationCurrent.Visible = False
            End If

            ' lblDRCurrent, txtDRCurrent
            txtDRCurrent.Top = cnt + txtDRCurrent.Margin.Top
            cnt = txtDRCurrent.Bottom + txtDRCurrent.Margin.Bottom

            ' The bbDamageTypesCurrent text is only rebuilt while ShowDRHelp is on; when it is off
            ' the box is just hidden.
            If ShowDRHelp Then
                bbDamageTypesCurrent.Visible = True
                bbDamageTypesCurrent.Top = cnt + bbDamageTypesCurrent.Margin.Top
                cnt = bbDamageTypesCurrent.Bottom + bbDamageTypesCurrent.Margin.Bottom
            Else
                bbDamageTypesCurrent.Visible = False
            End If

            ' lblDRNotesCurrent, ahlDRNotesCurrent
            If Visible Then
                ahlDRNotesCurrent.Visible = True
                lblDRNotesCurrent.Visible = True
                ahlDRNotesCurrent.Top = cnt + ahlDRNotesCurrent.Margin.Top
                cnt = ahlDRNotesCurrent.Bottom + ahlDRNotesCurrent.Margin.Bottom
            Else
                ahlDRNotesCurrent.Visible = False
                lblDRNotesCurrent.Visible = False
            End If

            ' lblDBCurrent, txtDBCurrent
            If InheritsBasic Then
                txtDBCurrent.Visible = True
                lblDBCurrent.Visible = True
                txtDBCurrent.Top = cnt + txtDBCurrent.Margin.Top
                cnt = txtDBCurrent.Bottom + txtDBCurrent.Margin.Bottom
            Else
                txtDBCurrent.Visible = False
                lblDBCurrent.Visible = False
            End If


            ' set pnlArmorCurrent based on the above
            btnDRHelpCurrent.Top = txtDRCurrent.Top - 2
            ' Labels sit 3 pixels below their text boxes to line up with the text. These Tops are
            ' set even for hidden rows.
            lblLocationCurrent.Top = txtLocationCurrent.Top + 3
            lblDRCurrent.Top = txtDRCurrent.Top + 3
            lblDRNotesCurrent.Top = ahlDRNotesCurrent.Top
            lblDBCurrent.Top = txtDBCurrent.Top + 3

            lblArmorBottomCurrent.Top = cnt + lblArmorBottomCurrent.Margin.Top
            ' The panel ends one pixel below its bottom label.
            pnlArmorCurrent.ClientSize = New Drawing.Size(pnlArmorCurrent.ClientSize.Width, lblArmorBottomCurrent.Bottom + 1)

        Else

            ' otherwise no tag of any kind appears for DR info on this item
            pnlArmor.Visible = False

            ' and for it's current amount either
            pnlArmorCurrent.Visible = False

        End If

        ' show my modifiers
        AppliedMods.RefreshForm()

        ' notes
        txtNotes.Text = tmpTrait.TagItem("vttnotes")

        ' needs
        txtNeedsEdit.Text = tmpTrait.TagItem("needs")
        txtNeeds.Text = ItemStillNeeds

        ' taboos
        txtTabooEdit.Text = tmpTrait.TagItem("taboo")
        txtTaboos.Text = tmpTrait.TagItem("tabootext")

        ' gives
        txtGivesEdit.Text = tmpTrait.TagItem("gives")
        txtConditionalsEdit.Text = tmpTrait.TagItem("conditional")

        txtBonuses.Text = tmpTrait.TagItem("bonuslist")
        txtConditionals.Text = tmpTrait.TagItem("conditionallist")

        ' type specific settings
        Select Case pItem.ItemType
            Case TraitTypes.iCharacterAttribute
                ' nothing specific to show for attributes

            Case TraitTypes.iSkill, TraitTypes.iSpell, TraitTypes.iMelee, TraitTypes.iRanged, TraitTypes.iAdvantage, TraitTypes.iDisadvantage
                ' nothing specific to show


            Case TraitTypes.iEquipment
                txtCount.Text = tmpTrait.TagItem("count")
                txtCost.Text = tmpTrait.TagItem("cost")
                txtWeight.Text = tmpTrait.TagItem("weight")

        End Select


        ' now reload bonus and conditional gives

        txtGives.Text = ""
        CombinedGives = ""

        ' Both owner lists are 1-based and hold entries for every trait, so only entries whose
        ' owner's IDKey equals this trait's are listed. This text comes from the owner's bonus
        ' list, not from the gives tag.
        For J = 1 To pItem.Owner.Bonuses.Count()

            If pItem.Owner.Bonuses(J).Owner.IDKey = pItem.IDKey Then



                ' get the bonus object
                aBonus = pItem.Owner.Bonuses(J)
                ' The one StringBuilder is reused for every entry, so it must be cleared first.
                TmpGives.Clear()

                ' insert the bonus points
                If aBonus.StringValue <> "" Then
                    ' A non-empty StringValue is shown as it is and replaces the numeric value.
                    TmpGives.Append(aBonus.StringValue)
                Else
                    ' create the bonus by it's point value, attaching -/+ as appropriate

                    If aBonus.Value < 0 Then
                        ' CStr already puts a minus on negative values, so only zero and up get a
                        ' "+". For example, -2 gives "-2", 3 gives "+3" and 0 gives "+0".
                        TmpGives.Append(CStr(aBonus.Value))
                    Else
                        TmpGives.Append("+" & CStr(aBonus.Value))
                    End If

                End If

                ' if the bonus is to points and there is no relative name, add pts
                If (aBonus.Affects = "points") AndAlso (aBonus.TargetTag = "") Then
                    ' For example, a value of 5 becomes "+5pts".
                    TmpGives.Append("pts")
                End If

                ' if this bonus is a gains, then don't reprint the origin
                If aBonus.IsGains Then
                    ' Gains entries read like "+1 to me::tag gained from Name". Without a
                    ' TargetTag the " to me::" part is left out.
                    NoteStr = ""
                    If (aBonus.TargetTag <> "") Then
                        NoteStr = " to me::" & aBonus.TargetTag
                    End If

                    ' save the modifier portion
                    TmpGives.Append(NoteStr)

                    ' if there is a class, add it with a ::
                    NameStr = modHelperFunctions.CombinedName(aBonus.FromName, aBonus.FromExt)
                    ' add the name
                    TmpGives.Append(" gained from " & NameStr)
                Else
                    ' get the location of the affects
                    ' look for a to first
                    LocStr = ""
                    NoteStr = ""
                    ' The search runs on a lower-cased copy, so " TO " also matches, but the
                    ' pieces are cut from the original text. Mid skips the four characters of " to
                    ' ". In "+2 to ST" the match is at 3, so the target starts at 7 and NoteStr is
                    ' "ST".
                    TextLocation = Parse.InStrWithMatching(LCase(aBonus.FullBonusText), " to ", ParserMatch.Standard, 1)
                    If TextLocation > 0 Then
                        LocStr = Trim(Microsoft.VisualBasic.Left(aBonus.FullBonusText, TextLocation - 1))
                        NoteStr = Trim(Mid(aBonus.FullBonusText, TextLocation + 4))
                    Else
                        ' no 'to ' found, so try to find the first space 
                        TextLocation = InStr(1, LCase(aBonus.FullBonusText), " ")
                        ' InStr returns 0 when there is no space, which counts as False. With no
                        ' space NoteStr stays "", so the entry ends in a bare " to ".
                        If TextLocation Then
                            LocStr = Trim(Microsoft.VisualBasic.Left(aBonus.FullBonusText, TextLocation - 1))
                            NoteStr = Trim(Mid(aBonus.FullBonusText, TextLocation + 1))
                        Else
                            ' no space found, so they gave us something wacky
                            ' leave it all alone.
                        End If
                    End If

                    TmpGives.Append(" to " & NoteStr)

                End If

                ' we now have the bonus completely in TmpGives.ToString
                ' see if we need to add a comma
                If CombinedGives <> "" Then
                    CombinedGives = CombinedGives & ", " & TmpGives.ToString
                Else
                    ' if it was blank then just set it as the bonus
                    CombinedGives = TmpGives.ToString
                End If

            End If

        Next

        txtGives.Text = CombinedGives


        ' conditional modifiers
        txtGivesConditionals.Text = ""
        CombinedGives = ""

        ' step through each conditional modifier
        For J = 1 To pItem.Owner.Conditionals.Count()

            ' Conditionals are formatted like ordinary bonuses, but they never get the "pts"
            ' suffix or the gains form.
            If pItem.Owner.Conditionals(J).Owner.IDKey = pItem.IDKey Then
                TmpGives.Clear()

                ' insert the bonus points
                If pItem.Owner.Conditionals(J).StringValue <> "" Then
                    TmpGives.Append(pItem.Owner.Conditionals(J).StringValue)
                Else
                    ' create the bonus by it's point value, attaching -/+ as appropriate

                    If pItem.Owner.Conditionals(J).Value < 0 Then
                        TmpGives.Append(CStr(pItem.Owner.Conditionals(J).Value))
                    Else
                        TmpGives.Append("+" & CStr(pItem.Owner.Conditionals(J).Value))
                    End If

                End If

                ' get the location of the affects
                ' look for a to first
                LocStr = ""
                NoteStr = ""
                TextLocation = Parse.InStrWithMatching(LCase(pItem.Owner.Conditionals(J).FullBonusText), " to ", ParserMatch.Standard, 1)
                If TextLocation > 0 Then
                    LocStr = Trim(Microsoft.VisualBasic.Left(pItem.Owner.Conditionals(J).FullBonusText, TextLocation - 1))
                    NoteStr = Trim(Mid(pItem.Owner.Conditionals(J).FullBonusText, TextLocation + 4))
                Else
                    ' no 'to ' found, so try to find the first space 
                    TextLocation = InStr(1, LCase(pItem.Owner.Conditionals(J).FullBonusText), " ")
                    If TextLocation Then
                        LocStr = Trim(Microsoft.VisualBasic.Left(pItem.Owner.Conditionals(J).FullBonusText, TextLocation - 1))
                        NoteStr = Trim(Mid(pItem.Owner.Conditionals(J).FullBonusText, TextLocation + 1))
                    Else
                        ' no space found, so they gave us something wacky
                        ' leave it all alone.
                    End If
                End If

                TmpGives.Append(" to " & NoteStr)

                ' we now have the bonus completely in TmpGives.ToString
                ' see if we need to add a comma
                If CombinedGives <> "" Then
                    CombinedGives = CombinedGives & ", " & TmpGives.ToString
                Else
                    ' if it was blank then just set it as the bonus
                    CombinedGives = TmpGives.ToString
                End If

            End If

        Next

        txtGivesConditionals.Text = CombinedGives

        ' where uses
        txtWhereEdit.Text = tmpTrait.TagItem("where")

        ' Refreshing is True only while the check boxes, the damage combo and the individual-modes
        ' box are set, and it goes back to False right after.
        Refreshing = True

        ' optional specialization
        If tmpTrait.TagItem("optspec") = "1" Then
            chkOptSpec.CheckState = CheckState.Checked
        Else
            chkOptSpec.CheckState = CheckState.Unchecked
        End If

        If LCase(tmpTrait.TagItem("gms")) = "yes" Then
            chkGMSheet.CheckState = CheckState.Checked
        Else
            chkGMSheet.CheckState = CheckState.Unchecked
        End If

        ' No Disadvantage to Parent
        ' Solve for NDL
        AnswerVal = modSolver.Solver(tmpTrait.TagItem("ndl"), pItem)

        ' if AnswerVal is non-zero, then the checkbox should be checked
        If AnswerVal <> 0 Then
            ' Any non-zero result checks the box, negatives included.
            chkNoDisads.CheckState = CheckState.Checked
        Else
            chkNoDisads.CheckState = CheckState.Unchecked
        End If

        ' Alternate attack
        If tmpTrait.TagItem("childprofile") = "1" Then
            ' childprofile holds one value, so at most one of these two boxes is ever checked: "1"
            ' for alternate attacks, "2" for parent mods to children.
            chkAltAttack.CheckState = CheckState.Checked
        Else
            chkAltAttack.CheckState = CheckState.Unchecked
        End If

        If tmpTrait.TagItem("childprofile") = "2" Then
            chkParentModsToChildMods.CheckState = CheckState.Checked
        Else
            chkParentModsToChildMods.CheckState = CheckState.Unchecked
        End If

        ' set defaults to hidden
        pnlAltAttacks.Visible = False

        ' only display these options if there is a parent field
        If tmpTrait.TagItem("isparent") <> "" Then

            ' only display for melee and ranged attacks
            If (tmpTrait.ItemType = TraitTypes.iMelee) OrElse (tmpTrait.ItemType = TraitTypes.iRanged) Then
                ' Checkbox positions and the pnlCheckboxes height change only for melee and ranged
                ' traits with an isparent tag; otherwise they keep their previous values.
                cnt = chkAltAttack.Bottom + vSpacer

                ' if alternate attacks is checked, show them above the Parent Mods to children field
                If tmpTrait.TagItem("childprofile") = "1" Then
                    pnlAltAttacks.Location = New Drawing.Point(chkAltAttack.Left, cnt)
                    pnlAltAttacks.Visible = True
                    cnt = cnt + pnlAltAttacks.Height + vSpacer

                    chkParentModsToChildMods.Top = cnt
                    ' add the height * space to the count
                    cnt = cnt + chkParentModsToChildMods.Height + vSpacer
                Else
                    pnlAltAttacks.Visible = False
                    chkParentModsToChildMods.Top = cnt
                    ' add the height * space to the count
                    cnt = cnt + chkParentModsToChildMods.Height + vSpacer
                End If

                lblCompatCheck.Top = cnt
                cnt = cnt + lblCompatCheck.Height + vSpacer

                pnlCheckboxes.ClientSize = New Drawing.Size(pnlCheckboxes.Width, cnt)
            Else
                pnlAltAttacks.Visible = False
            End If

        End If

        ' set the damagebasedon /damagemodes
        ' the default is to have this unfiltered, so we will add to the end the old mode separators
        StrVal = False
        ' tmp becomes the mode separators alone, one "|" fewer than the mode count. Three modes
        ' give "||", and 0 or 1 mode gives "". A damagebasedon that is empty or holds only those
        ' separators counts as unset and shows as "<default>".
        tmp = ""
        cnt = pItem.DamageModesCount
        For foundber = 1 To cnt - 1
            tmp = tmp & "|"
        Next

        ' now compare them all
        If DamageModesAreIndividual() Then
            ' it is no longer unified, so disable the box
            cmbDamageBasedOn.Enabled = False
            cmbDamageBasedOn.Text = "<set values per-mode below; set all the same to activate this box>"
            ' OldGlobalDamageBasedOn always gets the same text as the combo box, including this
            ' placeholder.
            OldGlobalDamageBasedOn = "<set values per-mode below; set all the same to activate this box>"
        Else
            cmbDamageBasedOn.Enabled = True
            found = pItem.Modes.TagItem(1, "damagebasedon")
            If (found = "") OrElse (found = tmp) Then found = "<default>"
            OldGlobalDamageBasedOn = found
            cmbDamageBasedOn.Text = found
        End If

        ' set if they should be set individually or not
        chkSetIndividually.Checked = SetModesIndividually

        Refreshing = False

        ' if needed, show melee weapon syntax
        cnt = 0
        cnt = tmpTrait.DamageModeTagItemCount("charreach")
        ' The melee modes editor appears when at least one mode has a charreach value. The ranged
        ' one below uses charrangemax the same way.
        If cnt > 0 Then
            usrMeleeWeaponModes.Visible = True
            usrMeleeWeaponModes.ShowBreak = aChar.Settings.ShowBreak
            If SetModesIndividually Then
                usrMeleeWeaponModes.AllowSetDamageBasedOn = True
            Else
                usrMeleeWeaponModes.AllowSetDamageBasedOn = False
            End If

            usrMeleeWeaponModes.EditItem = pItem
        Else
            usrMeleeWeaponModes.Visible = False
        End If

        lblSpacer.BackColor = AttackNumColor

        ' if needed, show ranged weapon syntax
        cnt = 0
        cnt = tmpTrait.DamageModeTagItemCount("charrangemax")


        If cnt > 0 Then
            usrRangedWeaponModes.Visible = True
            usrRangedWeaponModes.ShowMalf = aChar.Settings.ShowMalf
            usrRangedWeaponModes.ShowLC = aChar.Settings.ShowLC
            If SetModesIndividually Then
                usrRangedWeaponModes.AllowSetDamageBasedOn = True
            Else
                usrRangedWeaponModes.AllowSetDamageBasedOn = False
            End If

            usrRangedWeaponModes.EditItem = pItem
        Else
            usrRangedWeaponModes.Visible = False
        End If

        ' get the number of alt slots needed
        tmp = tmpTrait.TagItem("altabilityslots")
        ' An empty altabilityslots tag shows as 1.
        If tmp = "" Then tmp = "1"
        txtAltSlots.Text = tmp

        ' release the trait
        tmpTrait = Nothing

        ' set the modifier panel size
        If (lblMods.Height > AppliedMods.Height) Then
            ' The panel ends at whichever of lblMods and AppliedMods is taller, plus that
            ' control's bottom margin.
            pnlModifiers.Height = lblMods.Bottom + lblMods.Margin.Bottom
        Else
            pnlModifiers.Height = AppliedMods.Bottom + AppliedMods.Margin.Bottom
        End If

        usrUses.SetSelectedItems(pItem)
        ' pnlUses is sized after SetSelectedItems, so it fits the list as it now stands.
        pnlUses.ClientSize = New Drawing.Size(pnlUses.ClientSize.Width, usrUses.Height)

        ' set the control back to scroll position
        Me.ActiveControl = StoredActive
        ' The layout moves above can shift the focused control, so it is scrolled back into view.
        Me.pnlEditArea.ScrollControlIntoView(StoredActive)

    End Sub

End Class
