Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        '
        'blockLoadouts
        '
        Me.blockLoadouts.Location = New System.Drawing.Point(3, 1419)
        Me.blockLoadouts.Name = "blockLoadouts"
        Me.blockLoadouts.Prompt = "Some special handling options for your loadouts."
        Me.blockLoadouts.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockLoadouts.PromptForeColor = System.Drawing.Color.Black
        Me.blockLoadouts.ScaleImage = False
        Me.blockLoadouts.ShowImage = False
        Me.blockLoadouts.Size = New System.Drawing.Size(406, 212)
        Me.blockLoadouts.SubduedTitle = True
        Me.blockLoadouts.TabIndex = 7
        Me.blockLoadouts.Title = "Loadouts"
        Me.blockLoadouts.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockLoadouts.TitleForeColor = System.Drawing.Color.Black
        '
        'chkRenderNonLoadoutItemsInactive
        '
        Me.chkRenderNonLoadoutItemsInactive.AutoSize = True
        Me.chkRenderNonLoadoutItemsInactive.Location = New System.Drawing.Point(9, 49)
        Me.chkRenderNonLoadoutItemsInactive.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkRenderNonLoadoutItemsInactive.Name = "chkRenderNonLoadoutItemsInactive"
        Me.chkRenderNonLoadoutItemsInactive.Size = New System.Drawing.Size(276, 17)
        Me.chkRenderNonLoadoutItemsInactive.TabIndex = 0
        Me.chkRenderNonLoadoutItemsInactive.Text = "Render 'inactive' any items not in the current loadout."
        Me.chkRenderNonLoadoutItemsInactive.UseVisualStyleBackColor = True
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.BackColor = System.Drawing.SystemColors.Info
        Me.Label61.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label61.Location = New System.Drawing.Point(9, 66)
        Me.Label61.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label61.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label61.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(388, 26)
        Me.Label61.TabIndex = 1
        Me.Label61.Text = "Inactive traits don't grant bonuses. They're usually marked with a red X to the ri" & _
            "ght of the trait."
        '
        'chkGrayOutInactiveItems
        '
        Me.chkGrayOutInactiveItems.AutoSize = True
        Me.chkGrayOutInactiveItems.Location = New System.Drawing.Point(9, 98)
        Me.chkGrayOutInactiveItems.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkGrayOutInactiveItems.Name = "chkGrayOutInactiveItems"
        Me.chkGrayOutInactiveItems.Size = New System.Drawing.Size(136, 17)
        Me.chkGrayOutInactiveItems.TabIndex = 2
        Me.chkGrayOutInactiveItems.Text = "Gray out inactive items."
        Me.chkGrayOutInactiveItems.UseVisualStyleBackColor = True
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.BackColor = System.Drawing.SystemColors.Info
        Me.Label65.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label65.Location = New System.Drawing.Point(9, 115)
        Me.Label65.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label65.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label65.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(388, 26)
        Me.Label65.TabIndex = 3
        Me.Label65.Text = "Inactive items will be 'grayed out' using your 'hidden trait transparency' Progra" & _
            "m Options setting."
        '
        'chkIncludeUnassignedItemsInCurrentLoadout
        '
        Me.chkIncludeUnassignedItemsInCurrentLoadout.AutoSize = True
        Me.chkIncludeUnassignedItemsInCurrentLoadout.Location = New System.Drawing.Point(9, 147)
        Me.chkIncludeUnassignedItemsInCurrentLoadout.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkIncludeUnassignedItemsInCurrentLoadout.Name = "chkIncludeUnassignedItemsInCurrentLoadout"
        Me.chkIncludeUnassignedItemsInCurrentLoadout.Size = New System.Drawing.Size(248, 17)
        Me.chkIncludeUnassignedItemsInCurrentLoadout.TabIndex = 4
        Me.chkIncludeUnassignedItemsInCurrentLoadout.Text = "Include unassigned items in the current loadout"
        Me.chkIncludeUnassignedItemsInCurrentLoadout.UseVisualStyleBackColor = True
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.BackColor = System.Drawing.SystemColors.Info
        Me.Label70.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label70.Location = New System.Drawing.Point(9, 164)
        Me.Label70.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label70.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label70.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(388, 39)
        Me.Label70.TabIndex = 5
        Me.Label70.Text = "Default behavior only treats items specifically assigned to a loadout as part of " & _
            "a loadout. This option allows unassigned items to be treated as part of the curr" & _
            "ently active loadout as well."
        '
        'blockDefaultCharRules
        '
        Me.blockDefaultCharRules.BoxColor = System.Drawing.Color.Orange
        Me.blockDefaultCharRules.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultCharRules.Controls.Add(Me.UsrWarningLabel6)
        Me.blockDefaultCharRules.Controls.Add(Me.Panel3)
        Me.blockDefaultCharRules.Controls.Add(Me.Label20)
        Me.blockDefaultCharRules.Controls.Add(Me.chkGlobalRuleOf)
        Me.blockDefaultCharRules.Controls.Add(Me.Label22)
        Me.blockDefaultCharRules.Controls.Add(Me.chkUseDiceAddsConversion)
        Me.blockDefaultCharRules.Controls.Add(Me.Label24)
        Me.blockDefaultCharRules.Controls.Add(Me.chkModMultPercents)
        Me.blockDefaultCharRules.Controls.Add(Me.Label25)
        Me.blockDefaultCharRules.Controls.Add(Me.chkAllowNonIQOptSpecs)
        Me.blockDefaultCharRules.Controls.Add(Me.Label27)
        Me.blockDefaultCharRules.Controls.Add(Me.chkAllowStackingDeflect)
        Me.blockDefaultCharRules.Controls.Add(Me.Label29)
        Me.blockDefaultCharRules.Controls.Add(Me.chkAllowStackingFortify)
        Me.blockDefaultCharRules.Controls.Add(Me.Label30)
        Me.blockDefaultCharRules.Controls.Add(Me.chkNoDefaultLevelDiscount)
        Me.blockDefaultCharRules.Controls.Add(Me.Label73)
        Me.blockDefaultCharRules.Image = Nothing
        Me.blockDefaultCharRules.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDefaultCharRules.Location = New System.Drawing.Point(3, 1637)
        Me.blockDefaultCharRules.Name = "blockDefaultCharRules"
        Me.blockDefaultCharRules.Prompt = "Default rules settings for new characters."
        Me.blockDefaultCharRules.PromptBackColor = System.Drawing.Color.NavajoWhite
        Me.blockDefaultCharRules.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultCharRules.ScaleImage = False
        Me.blockDefaultCharRules.ShowImage = False
        Me.blockDefaultCharRules.Size = New System.Drawing.Size(406, 505)
        Me.blockDefaultCharRules.SubduedTitle = True
        Me.blockDefaultCharRules.TabIndex = 0
        Me.blockDefaultCharRules.Title = "Rules"
        Me.blockDefaultCharRules.TitleBackColor = System.Drawing.Color.Orange
        Me.blockDefaultCharRules.TitleForeColor = System.Drawing.Color.Black
        '
        'UsrWarningLabel6
        '
        Me.UsrWarningLabel6.BackColor = System.Drawing.Color.NavajoWhite
        Me.UsrWarningLabel6.ForeColor = System.Drawing.Color.Black
        Me.UsrWarningLabel6.Image = My.Resources.Resources.alpha_24_error
        Me.UsrWarningLabel6.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.UsrWarningLabel6.Location = New System.Drawing.Point(9, 49)
        Me.UsrWarningLabel6.Name = "UsrWarningLabel6"
        Me.UsrWarningLabel6.ScaleImage = False
        Me.UsrWarningLabel6.Size = New System.Drawing.Size(388, 39)
        Me.UsrWarningLabel6.TabIndex = 15
        Me.UsrWarningLabel6.Text = "Warning: These options change how some fundamental GURPS rules work. Do not chang" & _
            "e these optional rules unless you are sure your various GMs are using them."
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Label26)
        Me.Panel3.Controls.Add(Me.txtRuleOf)
        Me.Panel3.Location = New System.Drawing.Point(9, 94)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(388, 21)
        Me.Panel3.TabIndex = 1
        '
        'Label26
        '
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label26.Location = New System.Drawing.Point(66, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label26.Size = New System.Drawing.Size(322, 21)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Rule of (see p. B173, Rule of 20)"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRuleOf
        '
        Me.txtRuleOf.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtRuleOf.Location = New System.Drawing.Point(0, 0)
        Me.txtRuleOf.Name = "txtRuleOf"
        Me.txtRuleOf.Size = New System.Drawing.Size(66, 20)
        Me.txtRuleOf.TabIndex = 0
        Me.txtRuleOf.Text = "20"
        Me.txtRuleOf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Info
        Me.Label20.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label20.Location = New System.Drawing.Point(9, 115)
        Me.Label20.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label20.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label20.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(388, 13)
        Me.Label20.TabIndex = 16
        Me.Label20.Text = "Maximum attribute value used for skill defaults. Set to 0 to ignore."
        '
        'chkGlobalRuleOf
        '
        Me.chkGlobalRuleOf.AutoSize = True
        Me.chkGlobalRuleOf.Location = New System.Drawing.Point(9, 134)
        Me.chkGlobalRuleOf.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkGlobalRuleOf.Name = "chkGlobalRuleOf"
        Me.chkGlobalRuleOf.Size = New System.Drawing.Size(88, 17)
        Me.chkGlobalRuleOf.TabIndex = 3
        Me.chkGlobalRuleOf.Text = "Global rule of"
        Me.chkGlobalRuleOf.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Info
        Me.Label22.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label22.Location = New System.Drawing.Point(9, 151)
        Me.Label22.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label22.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label22.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(388, 26)
        Me.Label22.TabIndex = 17
        Me.Label22.Text = "Applies the 'Rule of' option to all standard defaults, not just defaults from att" & _
            "ributes. Does not affect techniques."
        '
        'chkUseDiceAddsConversion
        '
        Me.chkUseDiceAddsConversion.AutoSize = True
        Me.chkUseDiceAddsConversion.Location = New System.Drawing.Point(9, 183)
        Me.chkUseDiceAddsConversion.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkUseDiceAddsConversion.Name = "chkUseDiceAddsConversion"
        Me.chkUseDiceAddsConversion.Size = New System.Drawing.Size(290, 17)
        Me.chkUseDiceAddsConversion.TabIndex = 5
        Me.chkUseDiceAddsConversion.Text = "Use Optional Rule: Modifying Dice + Adds (see p. B269)"
        Me.chkUseDiceAddsConversion.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.SystemColors.Info
        Me.Label24.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label24.Location = New System.Drawing.Point(9, 200)
        Me.Label24.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label24.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label24.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(388, 13)
        Me.Label24.TabIndex = 18
        Me.Label24.Text = "Larger damage +Adds values are converted to more dice."
        '
        'chkModMultPercents
        '
        Me.chkModMultPercents.AutoSize = True
        Me.chkModMultPercents.Location = New System.Drawing.Point(9, 219)
        Me.chkModMultPercents.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkModMultPercents.Name = "chkModMultPercents"
        Me.chkModMultPercents.Size = New System.Drawing.Size(321, 17)
        Me.chkModMultPercents.TabIndex = 7
        Me.chkModMultPercents.Text = "Use Optional Rule: Multiplicative Modifiers (see Powers p. 102)"
        Me.chkModMultPercents.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.SystemColors.Info
        Me.Label25.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label25.Location = New System.Drawing.Point(9, 236)
        Me.Label25.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label25.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label25.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(388, 26)
        Me.Label25.TabIndex = 19
        Me.Label25.Text = "Percentage modifiers are applied in a multiplicative fashion rather than an additi" & _
            "ve one. See GURPS Powers for details."
        '
        'chkAllowNonIQOptSpecs
        '
        Me.chkAllowNonIQOptSpecs.AutoSize = True
        Me.chkAllowNonIQOptSpecs.Location = New System.Drawing.Point(9, 268)
        Me.chkAllowNonIQOptSpecs.Name = "chkAllowNonIQOptSpecs"
        Me.chkAllowNonIQOptSpecs.Size = New System.Drawing.Size(253, 17)
        Me.chkAllowNonIQOptSpecs.TabIndex = 9
        Me.chkAllowNonIQOptSpecs.Text = "Allow optional specialties for non-IQ based skills."
        Me.chkAllowNonIQOptSpecs.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.SystemColors.Info
        Me.Label27.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label27.Location = New System.Drawing.Point(9, 288)
        Me.Label27.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label27.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label27.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(388, 13)
        Me.Label27.TabIndex = 21
        Me.Label27.Text = "Normally, optional specialties are allowed only for skills based on IQ."
        '
        'chkAllowStackingDeflect
        '
        Me.chkAllowStackingDeflect.AutoSize = True
        Me.chkAllowStackingDeflect.Location = New System.Drawing.Point(9, 307)
        Me.chkAllowStackingDeflect.Name = "chkAllowStackingDeflect"
        Me.chkAllowStackingDeflect.Size = New System.Drawing.Size(175, 17)
        Me.chkAllowStackingDeflect.TabIndex = 22
        Me.chkAllowStackingDeflect.Text = "Allow Deflect bonuses to stack."
        Me.chkAllowStackingDeflect.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.SystemColors.Info
        Me.Label29.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label29.Location = New System.Drawing.Point(9, 327)
        Me.Label29.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label29.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label29.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(388, 39)
        Me.Label29.TabIndex = 23
        Me.Label29.Text = "Normally, when multiple Deflect enchantments apply bonuses to the same area, only" & _
            " the best one applies. See 'Limits on Effect' on p. B237. This option allows you" & _
            " to ignore that rule."
        '
        'chkAllowStackingFortify
        '
        Me.chkAllowStackingFortify.AutoSize = True
        Me.chkAllowStackingFortify.Location = New System.Drawing.Point(9, 372)
        Me.chkAllowStackingFortify.Name = "chkAllowStackingFortify"
        Me.chkAllowStackingFortify.Size = New System.Drawing.Size(169, 17)
        Me.chkAllowStackingFortify.TabIndex = 24
        Me.chkAllowStackingFortify.Text = "Allow Fortify bonuses to stack."
        Me.chkAllowStackingFortify.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.SystemColors.Info
        Me.Label30.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label30.Location = New System.Drawing.Point(9, 392)
        Me.Label30.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label30.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label30.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(388, 39)
        Me.Label30.TabIndex = 25
        Me.Label30.Text = "Normally, when multiple Fortify enchantments apply bonuses to the same area, only" & _
            " the best one applies. See 'Limits on Effect' on p. B237. This option allows you" & _
            " to ignore that rule."
        '
        'chkNoDefaultLevelDiscount
        '
        Me.chkNoDefaultLevelDiscount.AutoSize = True
        Me.chkNoDefaultLevelDiscount.Location = New System.Drawing.Point(9, 437)
        Me.chkNoDefaultLevelDiscount.Name = "chkNoDefaultLevelDiscount"
        Me.chkNoDefaultLevelDiscount.Size = New System.Drawing.Size(143, 17)
        Me.chkNoDefaultLevelDiscount.TabIndex = 26
        Me.chkNoDefaultLevelDiscount.Text = "No default level discount"
        Me.chkNoDefaultLevelDiscount.UseVisualStyleBackColor = True
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.BackColor = System.Drawing.SystemColors.Info
        Me.Label73.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label73.Location = New System.Drawing.Point(9, 457)
        Me.Label73.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label73.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label73.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(388, 39)
        Me.Label73.TabIndex = 27
        Me.Label73.Text = resources.GetString("Label73.Text")
        '
        'tabCurChar
        '
        Me.tabCurChar.Controls.Add(Me.FlowLayoutPanel2)
        Me.tabCurChar.Controls.Add(Me.pnlReset)
        Me.tabCurChar.Controls.Add(Me.pnlChooseCurrentCharacter)
        Me.tabCurChar.Location = New System.Drawing.Point(1, 24)
        Me.tabCurChar.Name = "tabCurChar"
        Me.tabCurChar.Size = New System.Drawing.Size(437, 430)
        Me.tabCurChar.TabIndex = 2
        Me.tabCurChar.Text = "Current Character Options"
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.AutoScroll = True
        Me.FlowLayoutPanel2.BackColor = System.Drawing.SystemColors.Window
        Me.FlowLayoutPanel2.Controls.Add(Me.MiserOptionsBlock1)
        Me.FlowLayoutPanel2.Controls.Add(Me.MiserOptionsBlock3)
        Me.FlowLayoutPanel2.Controls.Add(Me.blockCurCharInteractions)
        Me.FlowLayoutPanel2.Controls.Add(Me.blockCurCharSymbols)
        Me.FlowLayoutPanel2.Controls.Add(Me.blockCurCharLoadouts)
        Me.FlowLayoutPanel2.Controls.Add(Me.blockCurCharRules)
        Me.FlowLayoutPanel2.Controls.Add(Me.blockCurCharBoxNames)
        Me.FlowLayoutPanel2.Controls.Add(Me.blockTraitListGrouping)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(0, 126)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(437, 304)
        Me.FlowLayoutPanel2.TabIndex = 1
        '
        'MiserOptionsBlock1
        '
        Me.MiserOptionsBlock1.BoxColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock1.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock1.Controls.Add(Me.Panel2)
        Me.MiserOptionsBlock1.Image = Nothing
        Me.MiserOptionsBlock1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserOptionsBlock1.Location = New System.Drawing.Point(3, 3)
        Me.MiserOptionsBlock1.Name = "MiserOptionsBlock1"
        Me.MiserOptionsBlock1.Prompt = "Character sheets for this character."
        Me.MiserOptionsBlock1.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock1.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock1.ScaleImage = False
        Me.MiserOptionsBlock1.ShowImage = False
        Me.MiserOptionsBlock1.Size = New System.Drawing.Size(406, 217)
        Me.MiserOptionsBlock1.SubduedTitle = True
        Me.MiserOptionsBlock1.TabIndex = 3
        Me.MiserOptionsBlock1.Title = "Character Sheets"
        Me.MiserOptionsBlock1.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock1.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkdAltSheets)
        Me.Panel2.Controls.Add(Me.cmbCharSheet)
        Me.Panel2.Controls.Add(Me.Label36)
        Me.Panel2.Controls.Add(Me.Label38)
        Me.Panel2.Location = New System.Drawing.Point(9, 49)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(388, 159)
        Me.Panel2.TabIndex = 0
        '
        'chkdAltSheets
        '
        Me.chkdAltSheets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkdAltSheets.CheckOnClick = True
        Me.chkdAltSheets.FormattingEnabled = True
        Me.chkdAltSheets.Location = New System.Drawing.Point(108, 30)
        Me.chkdAltSheets.Name = "chkdAltSheets"
        Me.chkdAltSheets.Size = New System.Drawing.Size(277, 124)
        Me.chkdAltSheets.Sorted = True
        Me.chkdAltSheets.TabIndex = 5
        '
        'cmbCharSheet
        '
        Me.cmbCharSheet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCharSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCharSheet.FormattingEnabled = True
        Me.cmbCharSheet.Location = New System.Drawing.Point(108, 3)
        Me.cmbCharSheet.Name = "cmbCharSheet"
        Me.cmbCharSheet.Size = New System.Drawing.Size(277, 21)
        Me.cmbCharSheet.Sorted = True
        Me.cmbCharSheet.TabIndex = 3
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(3, 6)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(99, 13)
        Me.Label36.TabIndex = 2
        Me.Label36.Text = "Primary Sheet"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(3, 32)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(99, 13)
        Me.Label38.TabIndex = 4
        Me.Label38.Text = "Alternative Sheets"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MiserOptionsBlock3
        '
        Me.MiserOptionsBlock3.BoxColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock3.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock3.Controls.Add(Me.Panel29)
        Me.MiserOptionsBlock3.Image = Nothing
        Me.MiserOptionsBlock3.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserOptionsBlock3.Location = New System.Drawing.Point(3, 226)
        Me.MiserOptionsBlock3.Name = "MiserOptionsBlock3"
        Me.MiserOptionsBlock3.Prompt = "Export sheets for this character."
        Me.MiserOptionsBlock3.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock3.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock3.ScaleImage = False
        Me.MiserOptionsBlock3.ShowImage = False
        Me.MiserOptionsBlock3.Size = New System.Drawing.Size(406, 217)
        Me.MiserOptionsBlock3.SubduedTitle = True
        Me.MiserOptionsBlock3.TabIndex = 6
        Me.MiserOptionsBlock3.Title = "Export Sheets"
        Me.MiserOptionsBlock3.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock3.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.chkdAltExportSheets)
        Me.Panel29.Controls.Add(Me.cmbExportSheet)
        Me.Panel29.Controls.Add(Me.Label54)
        Me.Panel29.Controls.Add(Me.Label55)
        Me.Panel29.Location = New System.Drawing.Point(9, 49)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(388, 159)
        Me.Panel29.TabIndex = 0
        '
        'chkdAltExportSheets
        '
        Me.chkdAltExportSheets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkdAltExportSheets.CheckOnClick = True
        Me.chkdAltExportSheets.FormattingEnabled = True
        Me.chkdAltExportSheets.Location = New System.Drawing.Point(108, 30)
        Me.chkdAltExportSheets.Name = "chkdAltExportSheets"
        Me.chkdAltExportSheets.Size = New System.Drawing.Size(277, 124)
        Me.chkdAltExportSheets.Sorted = True
        Me.chkdAltExportSheets.TabIndex = 5
        '
        'cmbExportSheet
        '
        Me.cmbExportSheet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbExportSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExportSheet.FormattingEnabled = True
        Me.cmbExportSheet.Location = New System.Drawing.Point(108, 3)
        Me.cmbExportSheet.Name = "cmbExportSheet"
        Me.cmbExportSheet.Size = New System.Drawing.Size(277, 21)
        Me.cmbExportSheet.Sorted = True
        Me.cmbExportSheet.TabIndex = 3
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(3, 6)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(99, 13)
        Me.Label54.TabIndex = 2
        Me.Label54.Text = "Primary Sheet"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(3, 32)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(99, 13)
        Me.Label55.TabIndex = 4
        Me.Label55.Text = "Alternative Sheets"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'blockCurCharInteractions
        '
        Me.blockCurCharInteractions.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockCurCharInteractions.ContentBackColor = System.Drawing.Color.White
        Me.blockCurCharInteractions.Controls.Add(Me.chkAllowUserTraitOrdering)
        Me.blockCurCharInteractions.Controls.Add(Me.UsrWarningLabel2)
        Me.blockCurCharInteractions.Image = Nothing
        Me.blockCurCharInteractions.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockCurCharInteractions.Location = New System.Drawing.Point(3, 449)
        Me.blockCurCharInteractions.Name = "blockCurCharInteractions"
        Me.blockCurCharInteractions.Prompt = "How  GCA and this character interact."
        Me.blockCurCharInteractions.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockCurCharInteractions.PromptForeColor = System.Drawing.Color.Black
        Me.blockCurCharInteractions.ScaleImage = False
        Me.blockCurCharInteractions.ShowImage = False
        Me.blockCurCharInteractions.Size = New System.Drawing.Size(406, 101)
        Me.blockCurCharInteractions.SubduedTitle = True
        Me.blockCurCharInteractions.TabIndex = 1
        Me.blockCurCharInteractions.Title = "Interactions"
        Me.blockCurCharInteractions.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockCurCharInteractions.TitleForeColor = System.Drawing.Color.Black
        '
        'chkAllowUserTraitOrdering
        '
        Me.chkAllowUserTraitOrdering.AutoSize = True
        Me.chkAllowUserTraitOrdering.Location = New System.Drawing.Point(9, 49)
        Me.chkAllowUserTraitOrdering.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkAllowUserTraitOrdering.Name = "chkAllowUserTraitOrdering"
        Me.chkAllowUserTraitOrdering.Size = New System.Drawing.Size(140, 17)
        Me.chkAllowUserTraitOrdering.TabIndex = 0
        Me.chkAllowUserTraitOrdering.Text = "Use User Trait Ordering."
        Me.chkAllowUserTraitOrdering.UseVisualStyleBackColor = True
        '
        'UsrWarningLabel2
        '
        Me.UsrWarningLabel2.BackColor = System.Drawing.Color.MistyRose
        Me.UsrWarningLabel2.ForeColor = System.Drawing.Color.Black
        Me.UsrWarningLabel2.Image = My.Resources.Resources.alpha_16_warning
        Me.UsrWarningLabel2.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.UsrWarningLabel2.Location = New System.Drawing.Point(9, 66)
        Me.UsrWarningLabel2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.UsrWarningLabel2.Name = "UsrWarningLabel2"
        Me.UsrWarningLabel2.ScaleImage = False
        Me.UsrWarningLabel2.Size = New System.Drawing.Size(388, 26)
        Me.UsrWarningLabel2.TabIndex = 15
        Me.UsrWarningLabel2.Text = "User Trait Ordering means that you are responsible for ordering the items on the " & _
            "character the way you want to see them."
        '
        'blockCurCharSymbols
        '
        Me.blockCurCharSymbols.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockCurCharSymbols.ContentBackColor = System.Drawing.Color.White
        Me.blockCurCharSymbols.Controls.Add(Me.chkCharShowCharacterTraitSymbols)
        Me.blockCurCharSymbols.Controls.Add(Me.Label94)
        Me.blockCurCharSymbols.Controls.Add(Me.chkCharFlagOverspent)
        Me.blockCurCharSymbols.Controls.Add(Me.Label81)
        Me.blockCurCharSymbols.Controls.Add(Me.chkCharShowBreak)
        Me.blockCurCharSymbols.Controls.Add(Me.Label84)
        Me.blockCurCharSymbols.Controls.Add(Me.chkCharShowMalf)
        Me.blockCurCharSymbols.Controls.Add(Me.Label85)
        Me.blockCurCharSymbols.Controls.Add(Me.chkCharShowLC)
        Me.blockCurCharSymbols.Controls.Add(Me.Label87)
        Me.blockCurCharSymbols.Controls.Add(Me.chkCharApplyDBToActiveDefenses)
        Me.blockCurCharSymbols.Controls.Add(Me.Label92)
        Me.blockCurCharSymbols.Image = Nothing
        Me.blockCurCharSymbols.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockCurCharSymbols.Location = New System.Drawing.Point(3, 556)
        Me.blockCurCharSymbols.Name = "blockCurCharSymbols"
        Me.blockCurCharSymbols.Prompt = "Options that affect what is shown to you and how it may be determined."
        Me.blockCurCharSymbols.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockCurCharSymbols.PromptForeColor = System.Drawing.Color.Black
        Me.blockCurCharSymbols.ScaleImage = False
        Me.blockCurCharSymbols.ShowImage = False
        Me.blockCurCharSymbols.Size = New System.Drawing.Size(406, 398)
        Me.blockCurCharSymbols.SubduedTitle = True
        Me.blockCurCharSymbols.TabIndex = 5
        Me.blockCurCharSymbols.Title = "Symbols and Optional Display"
        Me.blockCurCharSymbols.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockCurCharSymbols.TitleForeColor = System.Drawing.Color.Black
        '
        'chkCharShowCharacterTraitSymbols
        '
        Me.chkCharShowCharacterTraitSymbols.AutoSize = True
        Me.chkCharShowCharacterTraitSymbols.Location = New System.Drawing.Point(9, 49)
        Me.chkCharShowCharacterTraitSymbols.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharShowCharacterTraitSymbols.Name = "chkCharShowCharacterTraitSymbols"
        Me.chkCharShowCharacterTraitSymbols.Size = New System.Drawing.Size(216, 17)
        Me.chkCharShowCharacterTraitSymbols.TabIndex = 0
        Me.chkCharShowCharacterTraitSymbols.Text = "Show symbols for traits in Character lists."
        Me.chkCharShowCharacterTraitSymbols.UseVisualStyleBackColor = True
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.BackColor = System.Drawing.SystemColors.Info
        Me.Label94.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label94.Location = New System.Drawing.Point(9, 66)
        Me.Label94.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label94.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label94.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(388, 26)
        Me.Label94.TabIndex = 1
        Me.Label94.Text = "Symbols are the little icons that display information about a trait, such as Phys" & _
            "ical or Exotic."
        '
        'chkCharFlagOverspent
        '
        Me.chkCharFlagOverspent.AutoSize = True
        Me.chkCharFlagOverspent.Location = New System.Drawing.Point(9, 98)
        Me.chkCharFlagOverspent.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharFlagOverspent.Name = "chkCharFlagOverspent"
        Me.chkCharFlagOverspent.Size = New System.Drawing.Size(181, 17)
        Me.chkCharFlagOverspent.TabIndex = 2
        Me.chkCharFlagOverspent.Text = "Flag overspent skills with an icon"
        Me.chkCharFlagOverspent.UseVisualStyleBackColor = True
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.BackColor = System.Drawing.SystemColors.Info
        Me.Label81.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label81.Location = New System.Drawing.Point(9, 115)
        Me.Label81.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label81.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label81.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(388, 65)
        Me.Label81.TabIndex = 3
        Me.Label81.Text = resources.GetString("Label81.Text")
        '
        'chkCharShowBreak
        '
        Me.chkCharShowBreak.AutoSize = True
        Me.chkCharShowBreak.Location = New System.Drawing.Point(9, 186)
        Me.chkCharShowBreak.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharShowBreak.Name = "chkCharShowBreak"
        Me.chkCharShowBreak.Size = New System.Drawing.Size(213, 17)
        Me.chkCharShowBreak.TabIndex = 4
        Me.chkCharShowBreak.Text = "Show Break values for melee weapons."
        Me.chkCharShowBreak.UseVisualStyleBackColor = True
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.BackColor = System.Drawing.SystemColors.Info
        Me.Label84.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label84.Location = New System.Drawing.Point(9, 203)
        Me.Label84.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label84.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label84.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(388, 13)
        Me.Label84.TabIndex = 5
        Me.Label84.Text = "The break value is an optional rule."
        '
        'chkCharShowMalf
        '
        Me.chkCharShowMalf.AutoSize = True
        Me.chkCharShowMalf.Location = New System.Drawing.Point(9, 222)
        Me.chkCharShowMalf.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharShowMalf.Name = "chkCharShowMalf"
        Me.chkCharShowMalf.Size = New System.Drawing.Size(210, 17)
        Me.chkCharShowMalf.TabIndex = 6
        Me.chkCharShowMalf.Text = "Show Malf values for ranged weapons."
        Me.chkCharShowMalf.UseVisualStyleBackColor = True
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.BackColor = System.Drawing.SystemColors.Info
        Me.Label85.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label85.Location = New System.Drawing.Point(9, 239)
        Me.Label85.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label85.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label85.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(388, 13)
        Me.Label85.TabIndex = 7
        Me.Label85.Text = "The Malf value is an optional rule."
        '
        'chkCharShowLC
        '
        Me.chkCharShowLC.AutoSize = True
        Me.chkCharShowLC.Location = New System.Drawing.Point(9, 258)
        Me.chkCharShowLC.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharShowLC.Name = "chkCharShowLC"
        Me.chkCharShowLC.Size = New System.Drawing.Size(203, 17)
        Me.chkCharShowLC.TabIndex = 8
        Me.chkCharShowLC.Text = "Show LC values for ranged weapons."
        Me.chkCharShowLC.UseVisualStyleBackColor = True
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.BackColor = System.Drawing.SystemColors.Info
        Me.Label87.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label87.Location = New System.Drawing.Point(9, 275)
        Me.Label87.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label87.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label87.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(388, 13)
        Me.Label87.TabIndex = 9
        Me.Label87.Text = "LC is typically not needed for reference in play."
        '
        'chkCharApplyDBToActiveDefenses
        '
        Me.chkCharApplyDBToActiveDefenses.AutoSize = True
        Me.chkCharApplyDBToActiveDefenses.Location = New System.Drawing.Point(9, 294)
        Me.chkCharApplyDBToActiveDefenses.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharApplyDBToActiveDefenses.Name = "chkCharApplyDBToActiveDefenses"
        Me.chkCharApplyDBToActiveDefenses.Size = New System.Drawing.Size(346, 17)
        Me.chkCharApplyDBToActiveDefenses.TabIndex = 10
        Me.chkCharApplyDBToActiveDefenses.Text = "Include your shield DB in the scores/levels for your active defenses."
        Me.chkCharApplyDBToActiveDefenses.UseVisualStyleBackColor = True
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.BackColor = System.Drawing.SystemColors.Info
        Me.Label92.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label92.Location = New System.Drawing.Point(9, 311)
        Me.Label92.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label92.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label92.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(388, 78)
        Me.Label92.TabIndex = 11
        Me.Label92.Text = resources.GetString("Label92.Text")
        '
        'blockCurCharLoadouts
        '
        Me.blockCurCharLoadouts.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockCurCharLoadouts.ContentBackColor = System.Drawing.Color.White
        Me.blockCurCharLoadouts.Controls.Add(Me.chkCharRenderNonLoadoutItemsInactive)
        Me.blockCurCharLoadouts.Controls.Add(Me.Label63)
        Me.blockCurCharLoadouts.Controls.Add(Me.chkCharGrayOutInactiveItems)
        Me.blockCurCharLoadouts.Controls.Add(Me.Label64)
        Me.blockCurCharLoadouts.Controls.Add(Me.chkCharIncludeUnassignedItemsInCurrentLoadout)
        Me.blockCurCharLoadouts.Controls.Add(Me.Label71)
        Me.blockCurCharLoadouts.Image = Nothing
        Me.blockCurCharLoadouts.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockCurCharLoadouts.Location = New System.Drawing.Point(3, 960)
        Me.blockCurCharLoadouts.Name = "blockCurCharLoadouts"
        Me.blockCurCharLoadouts.Prompt = "Some special handling options for your loadouts."
        Me.blockCurCharLoadouts.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockCurCharLoadouts.PromptForeColor = System.Drawing.Color.Black
        Me.blockCurCharLoadouts.ScaleImage = False
        Me.blockCurCharLoadouts.ShowImage = False
        Me.blockCurCharLoadouts.Size = New System.Drawing.Size(406, 212)
        Me.blockCurCharLoadouts.SubduedTitle = True
        Me.blockCurCharLoadouts.TabIndex = 7
        Me.blockCurCharLoadouts.Title = "Loadouts"
        Me.blockCurCharLoadouts.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockCurCharLoadouts.TitleForeColor = System.Drawing.Color.Black
        '
        'chkCharRenderNonLoadoutItemsInactive
        '
        Me.chkCharRenderNonLoadoutItemsInactive.AutoSize = True
        Me.chkCharRenderNonLoadoutItemsInactive.Location = New System.Drawing.Point(9, 49)
        Me.chkCharRenderNonLoadoutItemsInactive.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharRenderNonLoadoutItemsInactive.Name = "chkCharRenderNonLoadoutItemsInactive"
        Me.chkCharRenderNonLoadoutItemsInactive.Size = New System.Drawing.Size(276, 17)
        Me.chkCharRenderNonLoadoutItemsInactive.TabIndex = 0
        Me.chkCharRenderNonLoadoutItemsInactive.Text = "Render 'inactive' any items not in the current loadout."
        Me.chkCharRenderNonLoadoutItemsInactive.UseVisualStyleBackColor = True
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.BackColor = System.Drawing.SystemColors.Info
        Me.Label63.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label63.Location = New System.Drawing.Point(9, 66)
        Me.Label63.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label63.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label63.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(388, 26)
        Me.Label63.TabIndex = 1
        Me.Label63.Text = "Inactive traits don't grant bonuses. They're usually marked with a red X to the ri" & _
            "ght of the trait."
        '
        'chkCharGrayOutInactiveItems
        '
        Me.chkCharGrayOutInactiveItems.AutoSize = True
        Me.chkCharGrayOutInactiveItems.Location = New System.Drawing.Point(9, 98)
        Me.chkCharGrayOutInactiveItems.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharGrayOutInactiveItems.Name = "chkCharGrayOutInactiveItems"
        Me.chkCharGrayOutInactiveItems.Size = New System.Drawing.Size(136, 17)
        Me.chkCharGrayOutInactiveItems.TabIndex = 2
        Me.chkCharGrayOutInactiveItems.Text = "Gray out inactive items."
        Me.chkCharGrayOutInactiveItems.UseVisualStyleBackColor = True
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.BackColor = System.Drawing.SystemColors.Info
        Me.Label64.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label64.Location = New System.Drawing.Point(9, 115)
        Me.Label64.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label64.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label64.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(388, 26)
        Me.Label64.TabIndex = 3
        Me.Label64.Text = "Inactive items will be 'grayed out' using your 'hidden trait transparency' Progra" & _
            "m Options setting."
        '
        'chkCharIncludeUnassignedItemsInCurrentLoadout
        '
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.AutoSize = True
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.Location = New System.Drawing.Point(9, 147)
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.Name = "chkCharIncludeUnassignedItemsInCurrentLoadout"
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.Size = New System.Drawing.Size(248, 17)
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.TabIndex = 4
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.Text = "Include unassigned items in the current loadout"
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout.UseVisualStyleBackColor = True
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.BackColor = System.Drawing.SystemColors.Info
        Me.Label71.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label71.Location = New System.Drawing.Point(9, 164)
        Me.Label71.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label71.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label71.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(388, 39)
        Me.Label71.TabIndex = 5
        Me.Label71.Text = "Default behavior only treats items specifically assigned to a loadout as part of " & _
            "a loadout. This option allows unassigned items to be treated as part of the curr" & _
            "ently active loadout as well."
        '
        'blockCurCharRules
        '
        Me.blockCurCharRules.BoxColor = System.Drawing.Color.Orange
        Me.blockCurCharRules.ContentBackColor = System.Drawing.Color.White
        Me.blockCurCharRules.Controls.Add(Me.UsrWarningLabel1)
        Me.blockCurCharRules.Controls.Add(Me.Panel19)
        Me.blockCurCharRules.Controls.Add(Me.Label1)
        Me.blockCurCharRules.Controls.Add(Me.chkCharGlobalRuleOf)
        Me.blockCurCharRules.Controls.Add(Me.Label2)
        Me.blockCurCharRules.Controls.Add(Me.chkCharUseDiceAddsConversion)
        Me.blockCurCharRules.Controls.Add(Me.Label3)
        Me.blockCurCharRules.Controls.Add(Me.chkCharModMultPercents)
        Me.blockCurCharRules.Controls.Add(Me.Label15)
        Me.blockCurCharRules.Controls.Add(Me.chkCharAllowNonIQOptSpecs)
        Me.blockCurCharRules.Controls.Add(Me.Label28)
        Me.blockCurCharRules.Controls.Add(Me.chkCharAllowStackingDeflect)
        Me.blockCurCharRules.Controls.Add(Me.Label31)
        Me.blockCurCharRules.Controls.Add(Me.chkCharAllowStackingFortify)
        Me.blockCurCharRules.Controls.Add(Me.Label32)
        Me.blockCurCharRules.Controls.Add(Me.chkCharNoDefaultLevelDiscount)
        Me.blockCurCharRules.Controls.Add(Me.Label72)
        Me.blockCurCharRules.Image = Nothing
        Me.blockCurCharRules.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockCurCharRules.Location = New System.Drawing.Point(3, 1178)
        Me.blockCurCharRules.Name = "blockCurCharRules"
        Me.blockCurCharRules.Prompt = ""
        Me.blockCurCharRules.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockCurCharRules.PromptForeColor = System.Drawing.Color.Black
        Me.blockCurCharRules.ScaleImage = False
        Me.blockCurCharRules.ShowImage = False
        Me.blockCurCharRules.Size = New System.Drawing.Size(406, 476)
        Me.blockCurCharRules.SubduedTitle = True
        Me.blockCurCharRules.TabIndex = 0
        Me.blockCurCharRules.Title = "Rules"
        Me.blockCurCharRules.TitleBackColor = System.Drawing.Color.Orange
        Me.blockCurCharRules.TitleForeColor = System.Drawing.Color.Black
        '
        'UsrWarningLabel1
        '
        Me.UsrWarningLabel1.BackColor = System.Drawing.Color.NavajoWhite
        Me.UsrWarningLabel1.ForeColor = System.Drawing.Color.Black
        Me.UsrWarningLabel1.Image = My.Resources.Resources.alpha_24_error
        Me.UsrWarningLabel1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.UsrWarningLabel1.Location = New System.Drawing.Point(9, 23)
        Me.UsrWarningLabel1.Name = "UsrWarningLabel1"
        Me.UsrWarningLabel1.ScaleImage = False
        Me.UsrWarningLabel1.Size = New System.Drawing.Size(388, 39)
        Me.UsrWarningLabel1.TabIndex = 14
        Me.UsrWarningLabel1.Text = "Warning: These options change how some fundamental GURPS rules work. Do not chang" & _
            "e these optional rules unless you are sure your GM is using them."
        '
        'Panel19
        '
        Me.Panel19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel19.Controls.Add(Me.Label37)
        Me.Panel19.Controls.Add(Me.txtCharRuleOf)
        Me.Panel19.Location = New System.Drawing.Point(9, 68)
        Me.Panel19.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(388, 21)
        Me.Panel19.TabIndex = 0
        '
        'Label37
        '
        Me.Label37.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label37.Location = New System.Drawing.Point(66, 0)
        Me.Label37.Name = "Label37"
    End Sub
End Class
