' Supplies the event handlers and layout code for a trait editing panel that shows and hides its
' sub-panels to match the kind of item being edited. BuildDisplay reads pItem's type, tags and
' settings and decides which fields, checkboxes and panels are visible and where they sit. It then
' calls AdjustOrdering to restack the panels and RefreshDisplay to fill in values. Most handlers
' write an edited value back into pItem's tags and then refresh. Checkbox and combo handlers check
' the shared Refreshing flag so that values set while the display is being filled are not written
' back as user edits.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Imports GURPSCharacterAssistant
Imports GCA5Engine.modHelperFunctions
Imports GCA5Engine.modFormHelpers
Imports GCA5Engine.modTools
Imports GCA5Engine.GCATrait
Imports GCA5Engine.modConstants
Imports GCA5Engine.GCAModes
Imports GCA5Engine.GCAModifiers
Imports C1.Win.C1SuperTooltip
Imports GCA5Engine
Imports C1.Win.C1Command
Imports GCA5.Interfaces
Partial Public Class usrSimpleEditArea
    Inherits System.Windows.Forms.UserControl

    Private Sub cmbDamageBasedOn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDamageBasedOn.SelectedIndexChanged
        'Set the mode's damagebasedon.
        If Refreshing Then Exit Sub
        ' Leaves early when the selected entry matches OldGlobalDamageBasedOn, so choosing the
        ' current value again does not rerun DoDamageBasedOn.
        If OldGlobalDamageBasedOn = cmbDamageBasedOn.Items.Item(cmbDamageBasedOn.SelectedIndex) Then Exit Sub
        cmbDamageBasedOn.Text = cmbDamageBasedOn.Items.Item(cmbDamageBasedOn.SelectedIndex)
        Call DoDamageBasedOn()
    End Sub

    Private Sub btnModifiers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModifiers.Click
        RaiseEvent ModsButtonClicked(Me, New EventArgs)
    End Sub

    Private Sub btnUpDown_IncrementButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpDown.IncrementButtonClick
        ' Wraps the increment in WorkingStart/WorkingEnd so a busy indicator shows while the item
        ' recalculates; RefreshDisplay then shows the new level and points.
        EngineConfig.WorkingStart("btnIncrement", 1, "Incrementing...")
        Call pItem.Increment()
        Call RefreshDisplay()
        EngineConfig.WorkingEnd()
    End Sub

    Private Sub btnUpDown_DecrementButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpDown.DecrementButtonClick
        ' Mirrors the increment handler, using the item's Decrement.
        EngineConfig.WorkingStart("btnDecrement", 1, "Decrementing...")
        Call pItem.Decrement()
        Call RefreshDisplay()
        EngineConfig.WorkingEnd()
    End Sub


    Private Sub pnlEditArea_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlEditArea.FontChanged
        ' Passes the font on to both weapon-mode child controls so they stay consistent with this
        ' control.
        usrMeleeWeaponModes.Font = Me.Font
        usrRangedWeaponModes.Font = Me.Font
    End Sub

    Private Sub txtDB_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDB.Validating
        Dim NewValue As String
        Dim TextBox1 As TextBox = CType(sender, TextBox)

        ' The tag is written only when the box is on screen. Blank input removes the "db" tag
        ' instead of storing an empty value.
        If txtDB.Visible = True Then
            NewValue = Trim(txtDB.Text)
            NewValue = CleanUpText(NewValue).Trim
            If NewValue = "" Then
                pItem.DeleteTag("db")
            Else
                pItem.TagItem("db") = NewValue
            End If
        End If


        ' The value is stored before this check. If the text is flagged, the handler exits and the
        ' box keeps whatever back color ContainsBadTagData set; otherwise the normal window color
        ' is restored.
        If ContainsBadTagData(TextBox1, TextBox1.Text, "db") = True Then Exit Sub

        TextBox1.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Private Sub txtDR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDR.Validating
        Dim NewValue As String
        Dim TextBox1 As TextBox = CType(sender, TextBox)

        ' Same pattern as the DB box, applied to the "dr" tag.
        If txtDR.Visible = True Then
            NewValue = Trim(txtDR.Text)
            NewValue = CleanUpText(NewValue).Trim
            If NewValue = "" Then
                pItem.DeleteTag("dr")
            Else
                pItem.TagItem("dr") = NewValue
            End If
        End If


        If ContainsBadTagData(TextBox1, TextBox1.Text, "dr") = True Then Exit Sub

        TextBox1.BackColor = System.Drawing.SystemColors.Window

        ' Armor handling runs only when the entered text passes the bad-data check.
        Call DoArmor()

    End Sub

    Private Sub txtLocation_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLocation.Validating
        Dim NewValue As String
        Dim TextBox1 As TextBox = CType(sender, TextBox)

        ' Same store-or-delete pattern for the "location" tag, which also feeds DoArmor.
        If txtLocation.Visible = True Then
            NewValue = Trim(txtLocation.Text)
            NewValue = CleanUpText(NewValue).Trim
            If NewValue = "" Then
                pItem.DeleteTag("location")
            Else
                pItem.TagItem("location") = NewValue
            End If
        End If


        If ContainsBadTagData(TextBox1, TextBox1.Text, "location") = True Then Exit Sub

        TextBox1.BackColor = System.Drawing.SystemColors.Window
        Call DoArmor()

    End Sub

    ''' <summary>
    ''' Handles both DR help buttons and toggles ShowDRHelp; the refresh applies the new state.
    ''' </summary>
    Private Sub btnDRHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDRHelp.Click, btnDRHelpCurrent.Click
        'Show the help panel for editing DRs
        If ShowDRHelp Then
            ShowDRHelp = False
        Else
            ShowDRHelp = True
        End If
        Call RefreshDisplay()

    End Sub

    Private Sub txtDRNotes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDRNotes.Validating
        Dim NewValue As String
        Dim TextBox1 As TextBox = CType(sender, TextBox)


        ' Stores or deletes the "drnotes" tag. Unlike DR and location, this does not trigger armor
        ' handling.
        If txtDRNotes.Visible = True Then
            NewValue = Trim(txtDRNotes.Text)
            NewValue = CleanUpText(NewValue).Trim
            If NewValue = "" Then
                pItem.DeleteTag("drnotes")
            Else
                pItem.TagItem("drnotes") = NewValue
            End If
        End If


        If ContainsBadTagData(TextBox1, TextBox1.Text, "drnotes") = True Then Exit Sub

        TextBox1.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Private Sub txtMainWin_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMainWin.Validating
        'This is fired when the text is validated.
        Dim NewValue As String


        ' Only an editable box is processed. A blank value is kept, so the tag is cleared. Any
        ' non-numeric text is replaced with "0" (for example "abc" becomes "0").
        If txtMainWin.ReadOnly = False Then
            NewValue = txtMainWin.Text
            NewValue = CleanUpText(NewValue).Trim

            If NewValue = "" Then
                'This is ok
            Else
                If Not IsNumeric(NewValue) Then
                    'This is not ok, reset
                    NewValue = "0"
                End If
            End If

            ' The tag is written and the display refreshed only when the value actually changed.
            If NewValue = pItem.TagItem("mainwin") Then
                'Do Nothing
            Else
                pItem.TagItem("mainwin") = NewValue
                Call RefreshDisplay()
            End If
        End If


    End Sub

    Private Sub chkMainWin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMainWin.CheckedChanged
        'Check to see if we need to add a MainWin tag.
        If Refreshing = True Then Exit Sub

        ' Checking the box with no existing value seeds "mainwin" with 20; an existing value is
        ' kept. Unchecking clears the tag.
        If chkMainWin.CheckState = CheckState.Checked Then
            'add MainWin check
            If pItem.TagItem("mainwin") = "" Then
                pItem.TagItem("mainwin") = "20"
            End If
        Else
            pItem.TagItem("mainwin") = ""
        End If

        Call RefreshDisplay()

    End Sub

    Private Sub chkDisplayAdditional_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayAdditional.CheckedChanged
        If Refreshing = True Then Exit Sub

        ' The "display" tag always gets an explicit "yes" or "no" rather than being deleted.
        If chkDisplayAdditional.CheckState = CheckState.Checked Then
            pItem.TagItem("display") = "yes"
        Else
            pItem.TagItem("display") = "no"
        End If

        Call RefreshDisplay()

    End Sub

    Private Sub usrSimpleEditArea_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Builds the layout when the control first loads. BuildDisplay is public, so callers can
        ' also rebuild it later for another item.
        Call BuildDisplay()
    End Sub

    Private Sub btnAddBonus_Click(sender As Object, e As EventArgs) Handles btnAddBonus.Click
        AddBonus()
    End Sub

    '
    ' Private Methods
    '
    Private Sub BuildChildrenListBox()
        'Use this to set up all the Children abilities that make up this Parent.
        If Me.pItem Is Nothing Then Exit Sub

        ' Row height and column positions must be set before items are added, because
        ' lstChildren.ItemHeight is assigned there.
        Call ResetChildDisplay() 'Reset display sizes

        'Add child traits to lstChildren listbox here
        lstChildren.Items.Clear()
        ' BeginUpdate/EndUpdate stop the list from repainting for each child added.
        lstChildren.BeginUpdate()

        Dim itm As GCATrait
        If Me.pItem.Children.Count > 0 Then
            For Each itm In Me.pItem.Children
                ' Nothing entries in Children are skipped, so the list can hold fewer entries than
                ' Children.Count.
                If itm Is Nothing Then
                Else
                    lstChildren.Items.Add(itm)
                End If
            Next
        End If

        lstChildren.EndUpdate()

    End Sub
    ''' <summary>
    ''' Measures text in the list's font to set the row height and a two-column layout: a name
    ''' column and a right-aligned points column sized to fit "999 pts".
    ''' </summary>
    Private Sub ResetChildDisplay()
        'Resets the Child advantage display information

        Dim ChildArea As Integer
        Dim Graphic1 As Graphics
        Dim FontSize As SizeF
        Dim PointsWidth As Integer

        ChildArea = lstChildren.ClientSize.Width
        Graphic1 = lstChildren.CreateGraphics

        FontSize = Graphic1.MeasureString("variables", lstChildren.Font, ChildArea, StringFormat.GenericDefault)
        ' The row height is the measured text height rounded down plus 1, with a minimum of 16
        ' pixels.
        LineHeight = CInt(Microsoft.VisualBasic.Int(FontSize.Height) + 1)
        If LineHeight < 16 Then LineHeight = 16
        lstChildren.ItemHeight = LineHeight

        FontSize = Graphic1.MeasureString("...", lstChildren.Font)
        ' The ellipsis width is kept in ellipsisWidth for truncating text elsewhere.
        ellipsisWidth = CInt(Microsoft.VisualBasic.Int(FontSize.Width) + 1)

        'Get column offsets
        FontSize = Graphic1.MeasureString("999 pts", lstChildren.Font, ChildArea, StringFormat.GenericDefault)
        PointsWidth = CInt(FontSize.Width)

        ' The Graphics object from CreateGraphics is disposed once all measuring is done.
        Graphic1.Dispose()

        numCols = 2

        ' The arrays run from 0 to numCols, so there are three slots. Slot 0 has zero width and
        ' acts only as the left origin.
        ReDim ColLefts(numCols)
        ReDim ColWidths(numCols)

        ColLefts(0) = 0
        ColWidths(0) = 0

        ' The points column is anchored to the right edge. For example, if ChildArea is 300 and
        ' PointsWidth is 50, then ColLefts(2)=250 and ColWidths(2)=50.
        ColLefts(2) = ChildArea - PointsWidth
        ColWidths(2) = PointsWidth

        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ' The name column takes all remaining space. Continuing the example, ColLefts(1)=0 and
        ' ColWidths(1)=250.
        ColWidths(1) = ColLefts(2) - ColLefts(1)


    End Sub

    ''' <summary>
    ''' Puts every field back to a default state and then adjusts it for the current item, because
    ''' the same control is reused for different items. The order matters: visibility first, then
    ''' stacked checkbox positions, then panel ordering, and last the refresh that fills in values.
    ''' </summary>
    Public Sub BuildDisplay()


        Dim Cnt As Integer
        Dim bAllowOptSpec As Boolean
        Dim bHasCheckbox As Boolean
        Dim MyStat As String
        Dim MyDifficulty As String
        Dim bHasMeleeDamage As Boolean
        Dim bHasRangedDamage As Boolean
        Dim NewCount As Integer
        Dim MCnt As Integer = 0
        Dim LN As String

        If pItem Is Nothing Then Exit Sub

        ' Points the applied-modifiers control at the item being shown; ResetModsList does the
        ' same step on its own.
        AppliedMods.Owner = pItem


        With Me.pItem
            ' The name fields of stats are read-only.
            If .ItemType = TraitTypes.Stats Then
                txtName.ReadOnly = True
                txtNameExt.ReadOnly = True
            End If

            ' Defaults for a levelled trait: editable level and points, the up/down button 6
            ' pixels right of the level box, and the equipment-only count, weight and cost fields
            ' hidden.
            lblLevel.Text = "Level"
            lblLevel.Visible = True
            txtLevel.Width = 41

            txtLevel.ReadOnly = False
            txtLevel.Visible = True
            lblLevelName.Visible = True
            lblPoints.Visible = True
            txtPoints.Visible = True
            txtPoints.ReadOnly = False
            btnUpDown.Left = txtLevel.Left + txtLevel.Width + 6
            btnUpDown.Enabled = True
            lblCount.Visible = False
            txtCount.Visible = False
            lblWeight.Visible = False
            txtWeight.Visible = False
            lblCost.Visible = False
            txtCost.Visible = False
            ' vSpacer is the vertical gap between the name and name-extension boxes. It is used
            ' later as the spacing between stacked checkboxes.
            vSpacer = txtNameExt.Top - txtName.Top - txtName.Height

            ' The TL field appears when the item has a "tl" tag or all fields are forced on. When
            ' it is hidden, the name extension widens to match the name box.
            If .TagItem("tl") <> "" OrElse ShowAllFields = True Then
                lblTL.Visible = True
                txtTL.Visible = True
                txtNameExt.Width = 253
            Else
                lblTL.Visible = False
                txtTL.Visible = False
                txtNameExt.Width = txtName.Width
            End If

            Select Case pItem.ItemType
                Case TraitTypes.Stats
                    lblLevel.Text = "Score"
                    txtLevel.Text = pItem.Score
                    txtPoints.ReadOnly = True
                    btnUpDown.Enabled = False
                    ' A stat's score and points are read-only, and the up/down button is enabled
                    ' only when the item has an "up" or "down" tag.
                    If pItem.TagItem("up") <> "" OrElse pItem.TagItem("down") <> "" Then
                        btnUpDown.Enabled = True
                    End If
                    lblLevelName.Visible = False
                Case TraitTypes.Cultures, TraitTypes.Languages, TraitTypes.Advantages, TraitTypes.Perks, TraitTypes.Disadvantages, TraitTypes.Quirks
                    ' For these types, a "cost" tag without "/" makes the level read-only and
                    ' disables the up/down button. Points are always read-only.
                    If InStr(1, pItem.TagItem("cost"), "/") = 0 Then
                        txtLevel.ReadOnly = True
                    End If
                    txtPoints.ReadOnly = True
                    LN = .TagItem("cost")
                    If InStr(1, LN, "/") = 0 Then
                        btnUpDown.Enabled = False
                    End If

                Case TraitTypes.Equipment
                    lblLevel.Visible = False
                    txtLevel.Visible = False
                    lblLevelName.Visible = False
                    lblPoints.Visible = False
                    txtPoints.Visible = False

                    lblCount.Location = lblLevel.Location
                    txtCount.Location = txtLevel.Location
                    lblCount.Visible = True
                    txtCount.Visible = True
                    btnUpDown.Left = txtCount.Left + txtCount.Width + 6
                    btnUpDown.Top = txtCount.Top - 2

                    ' Equipment fields are laid out right to left from txtTL's right edge: weight
                    ' box, weight label, cost box, cost label, each 6 pixels left of the previous
                    ' one.
                    txtWeight.Location = New Point(txtTL.Left + txtTL.Width - txtWeight.Width, txtLevel.Top)
                    txtWeight.Visible = True
                    lblWeight.Location = New Point(txtWeight.Left - lblWeight.Width - 6, lblLevel.Top)
                    lblWeight.Visible = True
                    txtCost.Location = New Point(lblWeight.Left - txtCost.Width - 6, txtLevel.Top)
                    txtCost.Visible = True
                    lblCost.Location = New Point(txtCost.Left - lblCost.Width - 6, lblLevel.Top)
                    lblCost.Visible = True
            End Select

            Select Case .ItemType
                Case Is = TraitTypes.Skills, Is = TraitTypes.Spells
                    pnlFamiliarities.Visible = True
                Case Else
                    If ShowAllFields = True Then
                        pnlFamiliarities.Visible = True
                    Else
                        pnlFamiliarities.Visible = False
                    End If
            End Select

            pnlNotes.Visible = True

            Select Case .ItemType
                Case Is = TraitTypes.Skills, Is = TraitTypes.Spells
                    ' The "defaulted from" panel needs a "deffrom" tag or ShowAllFields. The
                    ' default panel itself appears only with ShowAllFields.
                    If .TagItem("deffrom") <> "" OrElse ShowAllFields = True Then
                        pnlDefaultedFrom.Visible = True
                        If ShowAllFields = True Then
                            pnlDefault.Visible = True
                        Else
                            pnlDefault.Visible = False
                        End If
                    Else
                        pnlDefault.Visible = False
                        pnlDefaultedFrom.Visible = False
                    End If
                Case Else
                    pnlDefault.Visible = False
                    pnlDefaultedFrom.Visible = False
            End Select

            If ShowAllFields = True Then
                pnlNeeds.Visible = True
            Else
                pnlNeeds.Visible = False
            End If

            If pItem.Owner.ItemNeedsCheck(pItem.CollectionKey, ItemStillNeeds, True, False, True) = True Then
            End If
            ' The needs list is reformatted into ItemStillNeeds. An empty result hides the
            ' still-needed panel unless ShowAllFields is on.
            ItemStillNeeds = ReturnSimpleFormattedNewStyleNeedsList(pItem.Owner, ItemStillNeeds)

            If ItemStillNeeds = "" AndAlso ShowAllFields = False Then
                pnlStillNeeded.Visible = False
            Else
                pnlStillNeeded.Visible = True
            End If

            If ShowAllFields = True Then
                pnlTaboo.Visible = True
            Else
                pnlTaboo.Visible = False
            End If


            If .TagItem("tabootext") = "" AndAlso ShowAllFields = False Then
                pnlCurrentTaboos.Visible = False
            Else
                pnlCurrentTaboos.Visible = True
            End If

            If ShowAllFields = True Then
                pnlGives.Visible = True
                pnlBonusBuilder.Visible = True
            Else
                pnlGives.Visible = False
                pnlBonusBuilder.Visible = False
            End If


            If .TagItem("gives") = "" AndAlso ShowAllFields = False Then
                pnlBonusesGenerated.Visible = False
            Else
                pnlBonusesGenerated.Visible = True

                ' The targets button appears only when the "gives" text contains a %chosentarget%
                ' or %chosentargets% placeholder.
                If .TagItem("gives").Contains("%chosentarget%") OrElse .TagItem("gives").Contains("%chosentargets%") Then
                    btnTargets.Visible = True
                Else
                    btnTargets.Visible = False
                End If

            End If

            If ShowAllFields = True Then
                pnlConditional.Visible = True
            Else
                pnlConditional.Visible = False
            End If

            If .TagItem("conditional") = "" AndAlso ShowAllFields = False Then
                pnlConditionalBonusesGenerated.Visible = False
            Else
                pnlConditionalBonusesGenerated.Visible = True
            End If

            If .BonusListItemsCount = 0 AndAlso ShowAllFields = False Then
                pnlBonusesList.Visible = False
            Else
                pnlBonusesList.Visible = True
            End If

            If Trim(.TagItem("conditionallist")) = "" AndAlso ShowAllFields = False Then
                pnlConditionalsList.Visible = False
            Else
                pnlConditionalsList.Visible = True
            End If

            'Mod adjustments...
            pnlModifiers.Visible = True
            ' The plain modifiers text box is hidden and the AppliedMods control takes its place
            ' and width.
            txtMods.Visible = False
            txtMods.Enabled = False
            AppliedMods.Location = New Point(txtMods.Left, txtMods.Top)
            AppliedMods.Width = txtMods.Width
            ' The modifiers panel height follows the taller of the label and AppliedMods, plus
            ' that control's bottom margin.
            If lblMods.Height > AppliedMods.Height Then
                pnlModifiers.Height = lblMods.Bottom + lblMods.Margin.Bottom
            Else
                pnlModifiers.Height = AppliedMods.Bottom + AppliedMods.Margin.Bottom
            End If

            Select Case pItem.ItemType
                Case Is = TraitTypes.Equipment
                    pnlWhere.Visible = True
                Case Else
                    If ShowAllFields = True Then
                        pnlWhere.Visible = True
                    Else
                        pnlWhere.Visible = False
                    End If
            End Select

            ' The links panel shows when the item links to, or is linked from, another item. It
            ' displays the stored names, not the keys.
            If .TagItem("linked") <> "" OrElse .TagItem("linkedfrom") <> "" Then
                txtLinked.Text = .TagItem("linkedname")
                txtLinkedFrom.Text = .TagItem("linkedfromnames")
                pnlLinks.Visible = True
            Else
                pnlLinks.Visible = False
            End If

            MyStat = ""
            MyDifficulty = ""

            bHasCheckbox = False
            bAllowOptSpec = False


            ' Cnt is the running top position for stacked option checkboxes. Each visible box is
            ' placed at Cnt, and Cnt then moves down by its height plus vSpacer. For example, with
            ' a top of 3, a height of 17 and vSpacer of 6, the next box goes at 26.
            Cnt = chkOptSpec.Top

            'OptSpec Checkbox
            If .ItemType = TraitTypes.Skills Then
                LN = .TagItem("type")
                NewCount = .Owner.ReturnSkillTypeNumFromName(LN)

                If NewCount = -1 Then
                    bAllowOptSpec = False
                Else
                    If .Owner.SkillTypes.Item(NewCount).Base < -1 Then

                        If .Owner.Settings.AllowNonIQOptSpecs = True Then
                            bAllowOptSpec = True
                        Else
                            'User wants to follow RAW
                            LN = .Owner.SkillTypes.Item(NewCount).DefaultStat()
                            Call SepNameAndPrefix(LN, MyStat, MyDifficulty)

                            If MyDifficulty = "IQ" Then
                                bAllowOptSpec = True
                            Else
                                bAllowOptSpec = False
                            End If

                        End If
                    Else
                        bAllowOptSpec = False
                    End If
                End If
            Else
                bAllowOptSpec = False
            End If

            ' An "optspec" tag of "1" always shows the checkbox, whatever the skill-type checks
            ' decided.
            If .TagItem("optspec") = "1" Then bAllowOptSpec = True

            ', and set to visible if it is a skill without
            'a default.
            If bAllowOptSpec = True Then
                chkOptSpec.Top = Cnt
                chkOptSpec.Visible = True
                bHasCheckbox = True
                Cnt = Cnt + chkOptSpec.Height + vSpacer
            Else
                chkOptSpec.Visible = False
            End If

            ' GM-sheet tagging needs the UI setting and is never offered for stats.
            If UIConfig.AllowGMSTagging = True And .ItemType <> TraitTypes.Stats Then
                chkGMSheet.Top = Cnt
                chkGMSheet.Visible = True
                bHasCheckbox = True
                Cnt = Cnt + chkGMSheet.Height + vSpacer
            Else
                chkGMSheet.Visible = False
            End If

            ' The no-disadvantages checkbox appears only for items with negative points.
            If .Points < 0 Then
                chkNoDisads.Top = Cnt
                chkNoDisads.Visible = True
                bHasCheckbox = True
                Cnt = Cnt + chkNoDisads.Height + vSpacer
            Else
                chkNoDisads.Visible = False
            End If

            bHasMeleeDamage = False
            chkAltAttack.Visible = False
            ' Despite their names, the two damage flags here only record whether the alt-attack
            ' checkbox (parent advantages and perks) and the parent-mods checkbox (any parent) are
            ' shown. The compatibility label appears when both are shown.
            If .TagItem("isparent") <> "" Then
                Select Case .ItemType
                    Case Is = TraitTypes.Advantages, Is = TraitTypes.Perks
                        chkAltAttack.Top = Cnt
                        chkAltAttack.Visible = True
                        bHasCheckbox = True
                        bHasMeleeDamage = True
                        Cnt = Cnt + chkAltAttack.Height + vSpacer
                End Select
            End If

            bHasRangedDamage = False
            chkParentModsToChildMods.Visible = False
            If .TagItem("isparent") <> "" Then
                chkParentModsToChildMods.Top = Cnt
                chkParentModsToChildMods.Visible = True
                bHasCheckbox = True
                bHasRangedDamage = True
                Cnt = Cnt + chkParentModsToChildMods.Height + vSpacer
            End If

            If bHasMeleeDamage = True And bHasRangedDamage = True Then
                lblCompatCheck.Top = Cnt
                lblCompatCheck.Visible = True
                Cnt = Cnt + lblCompatCheck.Height + vSpacer
            Else
                lblCompatCheck.Visible = False
            End If

            If bHasCheckbox = True Then
                ' The checkbox panel's client height is set to the final Cnt, so it fits the boxes
                ' stacked above.
                pnlCheckboxes.ClientSize = New Size(pnlCheckboxes.Width, Cnt)
                pnlCheckboxes.Visible = True
            Else
                pnlCheckboxes.Visible = False
            End If

            LN = .TagItem("dmg")

            ' The damage-based-on choices appear only when the "dmg" tag contains "sw" or "thr".
            ' The combo list is rebuilt each time, so entries do not pile up.
            If InStr(1, LN, "sw") > 0 OrElse InStr(1, LN, "thr") > 0 Then
                cmbDamageBasedOn.Items.Clear()
                cmbDamageBasedOn.Items.Add("<default>")
                cmbDamageBasedOn.Items.Add("ST:Striking ST")
                cmbDamageBasedOn.Items.Add("ST:One Arm Striking ST")
                cmbDamageBasedOn.Items.Add("ST:Two Arm Striking ST")
                pnlDamageBasedOn.Visible = True
                Call BuildDamageBasedOn()
            Else
                pnlDamageBasedOn.Visible = False
            End If

            'We'll use the DamageMode "charreach" as the deciding factor.
            MCnt = .DamageModeTagItemCount("charreach")
            If MCnt > 0 Then
                ' The melee modes control continues from the current Cnt, after the checkbox panel
                ' has been sized.
                usrMeleeWeaponModes.Top = Cnt
                usrMeleeWeaponModes.Visible = True
                Cnt = Cnt + usrMeleeWeaponModes.Height + vSpacer
            Else
                usrMeleeWeaponModes.Visible = False
            End If


            usrRangedWeaponModes.Top = Cnt
            usrRangedWeaponModes.Visible = False
            lblNumAltAttacks.Text = String.Format("{0} current abilities", Me.pItem.Children.Count)

        End With

        ' pnlUses is sized to the auto-sized uses control after it receives the item's selections.
        usrUses.AutoSize = True

        usrUses.SetSelectedItems(pItem)
        pnlUses.ClientSize = New Size(pnlUses.ClientSize.Width, usrUses.Height)

        Call AdjustOrdering()

        'Set the background colors, fonts
        Call RefreshDisplay()

    End Sub


    ''' <summary>
    ''' Walks PanelOrder and brings each named panel to the front in turn, so later names end up in
    ''' front of earlier ones. Each panel's back color comes from PanelData.
    ''' </summary>
    Private Sub AdjustOrdering()
        'Put the sections in order
        Dim FinishedPanel As Boolean = False
        Dim MyPanel As Panel
        Dim MyPanelName As String

        For Each MyPanelName In PanelOrder
            FinishedPanel = False

            MyPanel = Nothing

            ' Each order name is mapped to a single panel. "AttackModes" covers several controls,
            ' which it handles itself.
            Select Case MyPanelName
                Case "NameCostTL"
                    MyPanel = pnlNameCostTL
                Case "AttributeDisplay"
                    MyPanel = pnlAttributeDisplay
                Case "Modifiers"
                    MyPanel = pnlModifiers
                Case "Where"
                    MyPanel = pnlWhere
                Case "UserNotes"
                    MyPanel = pnlUserNotes
                Case "Familiarities"
                    MyPanel = pnlFamiliarities
                Case "Description"
                    MyPanel = pnlDescription
                Case "Page"
                    MyPanel = pnlPage
                Case "VTTNotes"
                    MyPanel = pnlNotes
                Case "Default"
                    MyPanel = pnlDefault
                Case "DefaultedFrom"
                    MyPanel = pnlDefaultedFrom
                Case "Needs"
                    MyPanel = pnlNeeds
                Case "StillNeeded"
                    MyPanel = pnlStillNeeded
                Case "Taboo"
                    MyPanel = pnlTaboo

                Case "CurrentTaboos"
                    MyPanel = pnlCurrentTaboos
                Case "Gives"
                    MyPanel = pnlGives
                Case "BonusesGenerated"
                    MyPanel = pnlBonusesGenerated
                Case "BonusBuilder"
                    MyPanel = pnlBonusBuilder
                Case "Conditional"
                    MyPanel = pnlConditional
                Case "ConditionalBonusesGenerated"
                    MyPanel = pnlConditionalBonusesGenerated
                Case "BonusesList"
                    MyPanel = pnlBonusesList
                Case "ConditionalsList"
                    MyPanel = pnlConditionalsList

                Case "Links"
                    MyPanel = pnlLinks
                Case "Armor"
                    MyPanel = pnlArmor
                Case "ArmorCurrent"
                    MyPanel = pnlArmorCurrent
                Case "Options"
                    MyPanel = pnlCheckboxes
                Case "AttackModes"
                    ' The attack-mode controls are restacked and recolored together. FinishedPanel
                    ' is set so the shared single-panel step below is skipped.
                    pnlDamageBasedOn.BringToFront()
                    pnlDamageBasedOn.BackColor = PanelData(MyPanelName).BackColor
                    usrMeleeWeaponModes.BringToFront()
                    usrMeleeWeaponModes.BackgroundColor = PanelData(MyPanelName).BackColor
                    lblSpacer.Hide()
                    usrRangedWeaponModes.BringToFront()
                    usrRangedWeaponModes.BackgroundColor = PanelData(MyPanelName).BackColor
                    pnlEditModes.BringToFront()
                    pnlEditModes.BackColor = PanelData(MyPanelName).BackColor
                    FinishedPanel = True
                Case "Uses"
                    MyPanel = pnlUses
            End Select

            If FinishedPanel = False Then
                MyPanel.BringToFront()
                MyPanel.BackColor = PanelData(MyPanelName).BackColor
            End If
        Next

    End Sub
    ''' <summary>
    ''' Stores in SetModesIndividually whether the item's damage modes use different damage-based-on
    ''' settings.
    ''' </summary>
    Private Sub BuildDamageBasedOn()


        If DamageModesAreIndividual() = True Then
            SetModesIndividually = True
        Else
            SetModesIndividually = False
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the "damagebasedon" tag is split by "|" into per-mode values and at
    ''' least one mode differs from mode 1, ignoring case.
    ''' </summary>
    Public Function DamageModesAreIndividual() As Boolean
        Dim i As Integer
        Dim DBOSeps As String
        Dim DBO As String
        Dim FirstValue As String
        Dim DBODBO As Boolean
        Dim Cnt As Integer

        DBOSeps = ""
        DBODBO = False

        With pItem
            Cnt = .DamageModesCount
            ' Builds the string a tag would hold if every mode were empty. For example, 3 damage
            ' modes give "||", and a single mode gives "".
            For i = 1 To Cnt - 1
                DBOSeps = DBOSeps & "|"
            Next

            DBO = .TagItem("damagebasedon")
            If DBO = "" Then
                'No need to check any other mode entry
            Else
                ' A tag made only of separators means no mode has a setting, so the result stays
                ' False.
                If DBO = DBOSeps Then
                    'no need
                Else
                    ' A value with no "|" applies to every mode, so it also counts as not
                    ' individual.
                    If InCount(DBO, "|") Then

                        Dim good As Boolean = True
                        ' Every mode is compared to mode 1 in lowercase. For example, "ST:Striking
                        ' ST|st:striking st" gives False, while "|ST:Striking ST" gives True.
                        FirstValue = .Modes.TagItem(1, "damagebasedon").ToLower()

                        For i = 2 To .Modes.Count
                            If FirstValue <> .Modes.TagItem(i, "damagebasedon").ToLower Then
                                good = False
                                Exit For
                            End If
                        Next
                        If good = False Then
                            DBODBO = True
                        End If

                    End If
                    'user is passing a specific setting to modes.
                End If
            End If

        End With

        Return DBODBO

    End Function


    ''' <summary>
    ''' Re-points the applied-modifiers control at the current pItem without rebuilding the rest of
    ''' the layout.
    ''' </summary>
    Public Sub ResetModsList()
        AppliedMods.Owner = pItem
    End Sub

End Class
