Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Label37.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Label37.Size = New System.Drawing.Size(322, 21)
        Label37.TabIndex = 1
        Label37.Text = "Rule of (see p. B173, Rule of 20)"
        Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        txtCharRuleOf.Dock = System.Windows.Forms.DockStyle.Left
        txtCharRuleOf.Location = New System.Drawing.Point(0, 0)
        txtCharRuleOf.Name = "txtCharRuleOf"
        txtCharRuleOf.Size = New System.Drawing.Size(66, 20)
        txtCharRuleOf.TabIndex = 0
        txtCharRuleOf.Text = "20"
        txtCharRuleOf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Label1.AutoSize = True
        Label1.BackColor = System.Drawing.SystemColors.Info
        Label1.ForeColor = System.Drawing.SystemColors.InfoText
        Label1.Location = New System.Drawing.Point(9, 89)
        Label1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label1.MaximumSize = New System.Drawing.Size(388, 0)
        Label1.MinimumSize = New System.Drawing.Size(388, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(388, 13)
        Label1.TabIndex = 9
        Label1.Text = "Maximum attribute value used for skill defaults. Set to 0 to ignore."
        chkCharGlobalRuleOf.AutoSize = True
        chkCharGlobalRuleOf.Location = New System.Drawing.Point(9, 108)
        chkCharGlobalRuleOf.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkCharGlobalRuleOf.Name = "chkCharGlobalRuleOf"
        chkCharGlobalRuleOf.Size = New System.Drawing.Size(88, 17)
        chkCharGlobalRuleOf.TabIndex = 2
        chkCharGlobalRuleOf.Text = "Global rule of"
        chkCharGlobalRuleOf.UseVisualStyleBackColor = True
        Label2.AutoSize = True
        Label2.BackColor = System.Drawing.SystemColors.Info
        Label2.ForeColor = System.Drawing.SystemColors.InfoText
        Label2.Location = New System.Drawing.Point(9, 125)
        Label2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label2.MaximumSize = New System.Drawing.Size(388, 0)
        Label2.MinimumSize = New System.Drawing.Size(388, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(388, 26)
        Label2.TabIndex = 10
        Label2.Text = "Applies the 'Rule of' option to all standard defaults, not just defaults from att" & _
            "ributes. Does not affect techniques."
        chkCharUseDiceAddsConversion.AutoSize = True
        chkCharUseDiceAddsConversion.Location = New System.Drawing.Point(9, 157)
        chkCharUseDiceAddsConversion.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkCharUseDiceAddsConversion.Name = "chkCharUseDiceAddsConversion"
        chkCharUseDiceAddsConversion.Size = New System.Drawing.Size(290, 17)
        chkCharUseDiceAddsConversion.TabIndex = 4
        chkCharUseDiceAddsConversion.Text = "Use Optional Rule: Modifying Dice + Adds (see p. B269)"
        chkCharUseDiceAddsConversion.UseVisualStyleBackColor = True
        Label3.AutoSize = True
        Label3.BackColor = System.Drawing.SystemColors.Info
        Label3.ForeColor = System.Drawing.SystemColors.InfoText
        Label3.Location = New System.Drawing.Point(9, 174)
        Label3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label3.MaximumSize = New System.Drawing.Size(388, 0)
        Label3.MinimumSize = New System.Drawing.Size(388, 0)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(388, 13)
        Label3.TabIndex = 12
        Label3.Text = "Larger damage +Adds values are converted to more dice."
        chkCharModMultPercents.AutoSize = True
        chkCharModMultPercents.Location = New System.Drawing.Point(9, 193)
        chkCharModMultPercents.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkCharModMultPercents.Name = "chkCharModMultPercents"
        chkCharModMultPercents.Size = New System.Drawing.Size(321, 17)
        chkCharModMultPercents.TabIndex = 6
        chkCharModMultPercents.Text = "Use Optional Rule: Multiplicative Modifiers (see Powers p. 102)"
        chkCharModMultPercents.UseVisualStyleBackColor = True
        Label15.AutoSize = True
        Label15.BackColor = System.Drawing.SystemColors.Info
        Label15.ForeColor = System.Drawing.SystemColors.InfoText
        Label15.Location = New System.Drawing.Point(9, 210)
        Label15.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label15.MaximumSize = New System.Drawing.Size(388, 0)
        Label15.MinimumSize = New System.Drawing.Size(388, 0)
        Label15.Name = "Label15"
        Label15.Size = New System.Drawing.Size(388, 26)
        Label15.TabIndex = 13
        Label15.Text = "Percentage modifiers are applied in a multiplicative fashion rather than an addit" & _
            "ive one. See GURPS Powers for details."
        chkCharAllowNonIQOptSpecs.AutoSize = True
        chkCharAllowNonIQOptSpecs.Location = New System.Drawing.Point(9, 242)
        chkCharAllowNonIQOptSpecs.Name = "chkCharAllowNonIQOptSpecs"
        chkCharAllowNonIQOptSpecs.Size = New System.Drawing.Size(253, 17)
        chkCharAllowNonIQOptSpecs.TabIndex = 8
        chkCharAllowNonIQOptSpecs.Text = "Allow optional specialties for non-IQ based skills."
        chkCharAllowNonIQOptSpecs.UseVisualStyleBackColor = True
        Label28.AutoSize = True
        Label28.BackColor = System.Drawing.SystemColors.Info
        Label28.ForeColor = System.Drawing.SystemColors.InfoText
        Label28.Location = New System.Drawing.Point(9, 262)
        Label28.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label28.MaximumSize = New System.Drawing.Size(388, 0)
        Label28.MinimumSize = New System.Drawing.Size(388, 0)
        Label28.Name = "Label28"
        Label28.Size = New System.Drawing.Size(388, 13)
        Label28.TabIndex = 15
        Label28.Text = "Normally, optional specialties are allowed only for skills based on IQ."
        chkCharAllowStackingDeflect.AutoSize = True
        chkCharAllowStackingDeflect.Location = New System.Drawing.Point(9, 281)
        chkCharAllowStackingDeflect.Name = "chkCharAllowStackingDeflect"
        chkCharAllowStackingDeflect.Size = New System.Drawing.Size(175, 17)
        chkCharAllowStackingDeflect.TabIndex = 16
        chkCharAllowStackingDeflect.Text = "Allow Deflect bonuses to stack."
        chkCharAllowStackingDeflect.UseVisualStyleBackColor = True
        Label31.AutoSize = True
        Label31.BackColor = System.Drawing.SystemColors.Info
        Label31.ForeColor = System.Drawing.SystemColors.InfoText
        Label31.Location = New System.Drawing.Point(9, 301)
        Label31.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label31.MaximumSize = New System.Drawing.Size(388, 0)
        Label31.MinimumSize = New System.Drawing.Size(388, 0)
        Label31.Name = "Label31"
        Label31.Size = New System.Drawing.Size(388, 39)
        Label31.TabIndex = 24
        Label31.Text = "Normally, when multiple Deflect enchantments apply bonuses to the same area, onl" & _
            "y the best one applies. See 'Limits on Effect' on p. B237. This option allows yo" & _
            "u to ignore that rule."
        chkCharAllowStackingFortify.AutoSize = True
        chkCharAllowStackingFortify.Location = New System.Drawing.Point(9, 346)
        chkCharAllowStackingFortify.Name = "chkCharAllowStackingFortify"
        chkCharAllowStackingFortify.Size = New System.Drawing.Size(169, 17)
        chkCharAllowStackingFortify.TabIndex = 25
        chkCharAllowStackingFortify.Text = "Allow Fortify bonuses to stack."
        chkCharAllowStackingFortify.UseVisualStyleBackColor = True
        Label32.AutoSize = True
        Label32.BackColor = System.Drawing.SystemColors.Info
        Label32.ForeColor = System.Drawing.SystemColors.InfoText
        Label32.Location = New System.Drawing.Point(9, 366)
        Label32.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label32.MaximumSize = New System.Drawing.Size(388, 0)
        Label32.MinimumSize = New System.Drawing.Size(388, 0)
        Label32.Name = "Label32"
        Label32.Size = New System.Drawing.Size(388, 39)
        Label32.TabIndex = 26
        Label32.Text = "Normally, when multiple Fortify enchantments apply bonuses to the same area, onl" & _
            "y the best one applies. See 'Limits on Effect' on p. B237. This option allows yo" & _
            "u to ignore that rule."
        chkCharNoDefaultLevelDiscount.AutoSize = True
        chkCharNoDefaultLevelDiscount.Location = New System.Drawing.Point(9, 411)
        chkCharNoDefaultLevelDiscount.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkCharNoDefaultLevelDiscount.Name = "chkCharNoDefaultLevelDiscount"
        chkCharNoDefaultLevelDiscount.Size = New System.Drawing.Size(143, 17)
        chkCharNoDefaultLevelDiscount.TabIndex = 27
        chkCharNoDefaultLevelDiscount.Text = "No default level discount"
        chkCharNoDefaultLevelDiscount.UseVisualStyleBackColor = True
        Label72.AutoSize = True
        Label72.BackColor = System.Drawing.SystemColors.Info
        Label72.ForeColor = System.Drawing.SystemColors.InfoText
        Label72.Location = New System.Drawing.Point(9, 428)
        Label72.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label72.MaximumSize = New System.Drawing.Size(388, 0)
        Label72.MinimumSize = New System.Drawing.Size(388, 0)
        Label72.Name = "Label72"
        Label72.Size = New System.Drawing.Size(388, 39)
        Label72.TabIndex = 28
        Label72.Text = "Turning this on effectively turns OFF the ability to improve skills from the defa" & _
            "ult level, and requires every point spent to buy levels normally, ignoring any d" & _
            "iscount defaulting might have provided."
        blockCurCharBoxNames.BoxColor = System.Drawing.Color.Gainsboro
        blockCurCharBoxNames.ContentBackColor = System.Drawing.Color.White
        blockCurCharBoxNames.Controls.Add(Me.Panel18)
        blockCurCharBoxNames.Controls.Add(Me.Panel17)
        blockCurCharBoxNames.Controls.Add(Me.Panel16)
        blockCurCharBoxNames.Controls.Add(Me.Panel15)
        blockCurCharBoxNames.Controls.Add(Me.Panel14)
        blockCurCharBoxNames.Controls.Add(Me.Panel13)
        blockCurCharBoxNames.Controls.Add(Me.Panel12)
        blockCurCharBoxNames.Controls.Add(Me.Panel32)
        blockCurCharBoxNames.Controls.Add(Me.Panel11)
        blockCurCharBoxNames.Controls.Add(Me.Panel10)
        blockCurCharBoxNames.Controls.Add(Me.Panel9)
        blockCurCharBoxNames.Controls.Add(Me.Panel8)
        blockCurCharBoxNames.Image = Nothing
        blockCurCharBoxNames.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockCurCharBoxNames.Location = New System.Drawing.Point(3, 1660)
        blockCurCharBoxNames.Name = "blockCurCharBoxNames"
        blockCurCharBoxNames.Prompt = "You can customize how the trait tabs in the Classic view, or the trait boxes in t" & _
            "he Unified view, are labeled. This does not affect their function or the types o" & _
            "f data they contain."
        blockCurCharBoxNames.PromptBackColor = System.Drawing.Color.WhiteSmoke
        blockCurCharBoxNames.PromptForeColor = System.Drawing.Color.Black
        blockCurCharBoxNames.ScaleImage = False
        blockCurCharBoxNames.ShowImage = False
        blockCurCharBoxNames.Size = New System.Drawing.Size(406, 401)
        blockCurCharBoxNames.SubduedTitle = True
        blockCurCharBoxNames.TabIndex = 2
        blockCurCharBoxNames.Title = "Trait Tab/Box Names"
        blockCurCharBoxNames.TitleBackColor = System.Drawing.Color.Gainsboro
        blockCurCharBoxNames.TitleForeColor = System.Drawing.Color.Black
        Panel18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel18.Controls.Add(Me.TextBox1)
        Panel18.Controls.Add(Me.Label4)
        Panel18.Location = New System.Drawing.Point(9, 74)
        Panel18.Name = "Panel18"
        Panel18.Size = New System.Drawing.Size(388, 21)
        Panel18.TabIndex = 0
        TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox1.Location = New System.Drawing.Point(100, 0)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New System.Drawing.Size(288, 20)
        TextBox1.TabIndex = 1
        Label4.Dock = System.Windows.Forms.DockStyle.Left
        Label4.Location = New System.Drawing.Point(0, 0)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(100, 21)
        Label4.TabIndex = 0
        Label4.Text = "Attributes"
        Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel17.Controls.Add(Me.TextBox2)
        Panel17.Controls.Add(Me.Label5)
        Panel17.Location = New System.Drawing.Point(9, 101)
        Panel17.Name = "Panel17"
        Panel17.Size = New System.Drawing.Size(388, 21)
        Panel17.TabIndex = 1
        TextBox2.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox2.Location = New System.Drawing.Point(100, 0)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New System.Drawing.Size(288, 20)
        TextBox2.TabIndex = 1
        Label5.Dock = System.Windows.Forms.DockStyle.Left
        Label5.Location = New System.Drawing.Point(0, 0)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(100, 21)
        Label5.TabIndex = 0
        Label5.Text = "Languages"
        Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel16.Controls.Add(Me.TextBox3)
        Panel16.Controls.Add(Me.Label6)
        Panel16.Location = New System.Drawing.Point(9, 128)
        Panel16.Name = "Panel16"
        Panel16.Size = New System.Drawing.Size(388, 21)
        Panel16.TabIndex = 2
        TextBox3.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox3.Location = New System.Drawing.Point(100, 0)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New System.Drawing.Size(288, 20)
        TextBox3.TabIndex = 1
        Label6.Dock = System.Windows.Forms.DockStyle.Left
        Label6.Location = New System.Drawing.Point(0, 0)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(100, 21)
        Label6.TabIndex = 0
        Label6.Text = "Cultural Familiarities"
        Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel15.Controls.Add(Me.TextBox4)
        Panel15.Controls.Add(Me.Label7)
        Panel15.Location = New System.Drawing.Point(9, 155)
        Panel15.Name = "Panel15"
        Panel15.Size = New System.Drawing.Size(388, 21)
        Panel15.TabIndex = 3
        TextBox4.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox4.Location = New System.Drawing.Point(100, 0)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New System.Drawing.Size(288, 20)
        TextBox4.TabIndex = 1
        Label7.Dock = System.Windows.Forms.DockStyle.Left
        Label7.Location = New System.Drawing.Point(0, 0)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(100, 21)
        Label7.TabIndex = 0
        Label7.Text = "Advantages"
        Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel14.Controls.Add(Me.TextBox5)
        Panel14.Controls.Add(Me.Label8)
        Panel14.Location = New System.Drawing.Point(9, 182)
        Panel14.Name = "Panel14"
        Panel14.Size = New System.Drawing.Size(388, 21)
        Panel14.TabIndex = 4
        TextBox5.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox5.Location = New System.Drawing.Point(100, 0)
        TextBox5.Name = "TextBox5"
        TextBox5.Size = New System.Drawing.Size(288, 20)
        TextBox5.TabIndex = 1
        Label8.Dock = System.Windows.Forms.DockStyle.Left
        Label8.Location = New System.Drawing.Point(0, 0)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(100, 21)
        Label8.TabIndex = 0
        Label8.Text = "Perks"
        Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel13.Controls.Add(Me.TextBox6)
        Panel13.Controls.Add(Me.Label9)
        Panel13.Location = New System.Drawing.Point(9, 209)
        Panel13.Name = "Panel13"
        Panel13.Size = New System.Drawing.Size(388, 21)
        Panel13.TabIndex = 5
        TextBox6.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox6.Location = New System.Drawing.Point(100, 0)
        TextBox6.Name = "TextBox6"
        TextBox6.Size = New System.Drawing.Size(288, 20)
        TextBox6.TabIndex = 1
        Label9.Dock = System.Windows.Forms.DockStyle.Left
        Label9.Location = New System.Drawing.Point(0, 0)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(100, 21)
        Label9.TabIndex = 0
        Label9.Text = "Disadvantages"
        Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel12.Controls.Add(Me.TextBox7)
        Panel12.Controls.Add(Me.Label10)
        Panel12.Location = New System.Drawing.Point(9, 236)
        Panel12.Name = "Panel12"
        Panel12.Size = New System.Drawing.Size(388, 21)
        Panel12.TabIndex = 6
        TextBox7.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox7.Location = New System.Drawing.Point(100, 0)
        TextBox7.Name = "TextBox7"
        TextBox7.Size = New System.Drawing.Size(288, 20)
        TextBox7.TabIndex = 1
        Label10.Dock = System.Windows.Forms.DockStyle.Left
        Label10.Location = New System.Drawing.Point(0, 0)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(100, 21)
        Label10.TabIndex = 0
        Label10.Text = "Quirks"
        Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel32.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel32.Controls.Add(Me.TextBox12)
        Panel32.Controls.Add(Me.Label68)
        Panel32.Location = New System.Drawing.Point(9, 263)
        Panel32.Name = "Panel32"
        Panel32.Size = New System.Drawing.Size(388, 21)
        Panel32.TabIndex = 7
        TextBox12.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox12.Location = New System.Drawing.Point(100, 0)
        TextBox12.Name = "TextBox12"
        TextBox12.Size = New System.Drawing.Size(288, 20)
        TextBox12.TabIndex = 1
        Label68.Dock = System.Windows.Forms.DockStyle.Left
        Label68.Location = New System.Drawing.Point(0, 0)
        Label68.Name = "Label68"
        Label68.Size = New System.Drawing.Size(100, 21)
        Label68.TabIndex = 0
        Label68.Text = "Features"
        Label68.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel11.Controls.Add(Me.TextBox8)
        Panel11.Controls.Add(Me.Label11)
        Panel11.Location = New System.Drawing.Point(9, 290)
        Panel11.Name = "Panel11"
        Panel11.Size = New System.Drawing.Size(388, 21)
        Panel11.TabIndex = 7
        TextBox8.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox8.Location = New System.Drawing.Point(100, 0)
        TextBox8.Name = "TextBox8"
        TextBox8.Size = New System.Drawing.Size(288, 20)
        TextBox8.TabIndex = 1
        Label11.Dock = System.Windows.Forms.DockStyle.Left
        Label11.Location = New System.Drawing.Point(0, 0)
        Label11.Name = "Label11"
        Label11.Size = New System.Drawing.Size(100, 21)
        Label11.TabIndex = 0
        Label11.Text = "Skills"
        Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel10.Controls.Add(Me.TextBox9)
        Panel10.Controls.Add(Me.Label12)
        Panel10.Location = New System.Drawing.Point(9, 317)
        Panel10.Name = "Panel10"
        Panel10.Size = New System.Drawing.Size(388, 21)
        Panel10.TabIndex = 8
        TextBox9.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox9.Location = New System.Drawing.Point(100, 0)
        TextBox9.Name = "TextBox9"
        TextBox9.Size = New System.Drawing.Size(288, 20)
        TextBox9.TabIndex = 1
        Label12.Dock = System.Windows.Forms.DockStyle.Left
        Label12.Location = New System.Drawing.Point(0, 0)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(100, 21)
        Label12.TabIndex = 0
        Label12.Text = "Spells"
        Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel9.Controls.Add(Me.TextBox10)
        Panel9.Controls.Add(Me.Label13)
        Panel9.Location = New System.Drawing.Point(9, 344)
        Panel9.Name = "Panel9"
        Panel9.Size = New System.Drawing.Size(388, 21)
        Panel9.TabIndex = 9
        TextBox10.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox10.Location = New System.Drawing.Point(100, 0)
        TextBox10.Name = "TextBox10"
        TextBox10.Size = New System.Drawing.Size(288, 20)
        TextBox10.TabIndex = 1
        Label13.Dock = System.Windows.Forms.DockStyle.Left
        Label13.Location = New System.Drawing.Point(0, 0)
        Label13.Name = "Label13"
        Label13.Size = New System.Drawing.Size(100, 21)
        Label13.TabIndex = 0
        Label13.Text = "Equipment"
        Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel8.Controls.Add(Me.TextBox11)
        Panel8.Controls.Add(Me.Label14)
        Panel8.Location = New System.Drawing.Point(9, 371)
        Panel8.Name = "Panel8"
        Panel8.Size = New System.Drawing.Size(388, 21)
        Panel8.TabIndex = 10
        TextBox11.Dock = System.Windows.Forms.DockStyle.Fill
        TextBox11.Location = New System.Drawing.Point(100, 0)
        TextBox11.Name = "TextBox11"
        TextBox11.Size = New System.Drawing.Size(288, 20)
        TextBox11.TabIndex = 1
        Label14.Dock = System.Windows.Forms.DockStyle.Left
        Label14.Location = New System.Drawing.Point(0, 0)
        Label14.Name = "Label14"
        Label14.Size = New System.Drawing.Size(100, 21)
        Label14.TabIndex = 0
        Label14.Text = "Templates"
        Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        blockTraitListGrouping.BoxColor = System.Drawing.Color.Orange
        blockTraitListGrouping.ContentBackColor = System.Drawing.Color.White
        blockTraitListGrouping.Controls.Add(Me.MiserWarningLabel3)
        blockTraitListGrouping.Controls.Add(Me.pnlTraitListGrouping)
        blockTraitListGrouping.Image = Nothing
        blockTraitListGrouping.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockTraitListGrouping.Location = New System.Drawing.Point(3, 2067)
        blockTraitListGrouping.Name = "blockTraitListGrouping"
        blockTraitListGrouping.Prompt = "Traits can be grouped in certain listings to break them out of the general listin" & _
            "g, or to break the entire listing into clusters of traits. Specify how you'd lik" & _
            "e that to work, if at all."
        blockTraitListGrouping.PromptBackColor = System.Drawing.Color.NavajoWhite
        blockTraitListGrouping.PromptForeColor = System.Drawing.Color.Black
        blockTraitListGrouping.ScaleImage = False
        blockTraitListGrouping.ShowImage = False
        blockTraitListGrouping.Size = New System.Drawing.Size(406, 519)
        blockTraitListGrouping.SubduedTitle = True
        blockTraitListGrouping.TabIndex = 4
        blockTraitListGrouping.Title = "Trait List Grouping"
        blockTraitListGrouping.TitleBackColor = System.Drawing.Color.Orange
        blockTraitListGrouping.TitleForeColor = System.Drawing.Color.Black
        MiserWarningLabel3.BackColor = System.Drawing.Color.NavajoWhite
        MiserWarningLabel3.ForeColor = System.Drawing.Color.Black
        MiserWarningLabel3.Image = My.Resources.Resources.alpha_16_warning
        MiserWarningLabel3.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        MiserWarningLabel3.Location = New System.Drawing.Point(9, 71)
        MiserWarningLabel3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        MiserWarningLabel3.Name = "MiserWarningLabel3"
        MiserWarningLabel3.ScaleImage = False
        MiserWarningLabel3.Size = New System.Drawing.Size(388, 26)
        MiserWarningLabel3.TabIndex = 16
        MiserWarningLabel3.Text = "Using the Grouping options requires extra processing, and may have a significant " & _
            "impact on how quickly the lists can refresh."
        pnlTraitListGrouping.Controls.Add(Me.cmbGroupTraitTypes)
        pnlTraitListGrouping.Controls.Add(Me.usrCharGroupingOptions)
        pnlTraitListGrouping.Location = New System.Drawing.Point(9, 103)
        pnlTraitListGrouping.Name = "pnlTraitListGrouping"
        pnlTraitListGrouping.Size = New System.Drawing.Size(388, 407)
        pnlTraitListGrouping.TabIndex = 0
        cmbGroupTraitTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmbGroupTraitTypes.FormattingEnabled = True
        cmbGroupTraitTypes.Location = New System.Drawing.Point(3, 3)
        cmbGroupTraitTypes.Name = "cmbGroupTraitTypes"
        cmbGroupTraitTypes.Size = New System.Drawing.Size(382, 21)
        cmbGroupTraitTypes.TabIndex = 1
        usrCharGroupingOptions.Location = New System.Drawing.Point(3, 30)
        usrCharGroupingOptions.Name = "usrCharGroupingOptions"
        usrCharGroupingOptions.Options = Nothing
        usrCharGroupingOptions.Size = New System.Drawing.Size(382, 371)
        usrCharGroupingOptions.TabIndex = 0
        usrCharGroupingOptions.TagRefs = Nothing
        pnlReset.AutoSize = True
        pnlReset.BackColor = System.Drawing.SystemColors.Window
        pnlReset.Controls.Add(Me.btnReset)
        pnlReset.Dock = System.Windows.Forms.DockStyle.Top
        pnlReset.ForeColor = System.Drawing.SystemColors.WindowText
        pnlReset.Location = New System.Drawing.Point(0, 91)
        pnlReset.Name = "pnlReset"
        pnlReset.Padding = New System.Windows.Forms.Padding(3)
        pnlReset.Size = New System.Drawing.Size(437, 35)
        pnlReset.TabIndex = 4
        btnReset.Location = New System.Drawing.Point(3, 6)
        btnReset.Name = "btnReset"
        btnReset.Size = New System.Drawing.Size(117, 23)
        btnReset.TabIndex = 38
        btnReset.Text = "Copy from Default"
        btnReset.UseVisualStyleBackColor = True
        pnlChooseCurrentCharacter.AutoSize = True
        pnlChooseCurrentCharacter.BackColor = System.Drawing.SystemColors.Window
        pnlChooseCurrentCharacter.Controls.Add(Me.pnlChooseCharInterior)
        pnlChooseCurrentCharacter.Dock = System.Windows.Forms.DockStyle.Top
        pnlChooseCurrentCharacter.ForeColor = System.Drawing.SystemColors.WindowText
        pnlChooseCurrentCharacter.Location = New System.Drawing.Point(0, 0)
        pnlChooseCurrentCharacter.Name = "pnlChooseCurrentCharacter"
        pnlChooseCurrentCharacter.Padding = New System.Windows.Forms.Padding(3)
        pnlChooseCurrentCharacter.Size = New System.Drawing.Size(437, 91)
        pnlChooseCurrentCharacter.TabIndex = 0
        pnlChooseCharInterior.AutoSize = True
        pnlChooseCharInterior.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        pnlChooseCharInterior.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        pnlChooseCharInterior.Controls.Add(Me.pnlChooser)
        pnlChooseCharInterior.Controls.Add(Me.lblCharOptions)
        pnlChooseCharInterior.Dock = System.Windows.Forms.DockStyle.Top
        pnlChooseCharInterior.Location = New System.Drawing.Point(3, 3)
        pnlChooseCharInterior.Name = "pnlChooseCharInterior"
        pnlChooseCharInterior.Padding = New System.Windows.Forms.Padding(3)
        pnlChooseCharInterior.Size = New System.Drawing.Size(431, 85)
        pnlChooseCharInterior.TabIndex = 0
        pnlChooser.Controls.Add(Me.lstChars)
        pnlChooser.Controls.Add(Me.Label16)
        pnlChooser.Dock = System.Windows.Forms.DockStyle.Top
        pnlChooser.Location = New System.Drawing.Point(3, 51)
        pnlChooser.Name = "pnlChooser"
        pnlChooser.Size = New System.Drawing.Size(423, 29)
        pnlChooser.TabIndex = 4
        lstChars.Dock = System.Windows.Forms.DockStyle.Fill
        lstChars.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        lstChars.ForeColor = System.Drawing.SystemColors.ControlText
        lstChars.FormattingEnabled = True
        lstChars.Location = New System.Drawing.Point(93, 0)
        lstChars.Name = "lstChars"
        lstChars.Size = New System.Drawing.Size(330, 21)
        lstChars.TabIndex = 2
        Label16.AutoSize = True
        Label16.Dock = System.Windows.Forms.DockStyle.Left
        Label16.Location = New System.Drawing.Point(0, 0)
        Label16.Name = "Label16"
        Label16.Padding = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Label16.Size = New System.Drawing.Size(93, 16)
        Label16.TabIndex = 1
        Label16.Text = "Current Character"
        Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        lblCharOptions.Dock = System.Windows.Forms.DockStyle.Top
        lblCharOptions.Location = New System.Drawing.Point(3, 3)
        lblCharOptions.Name = "lblCharOptions"
        lblCharOptions.Padding = New System.Windows.Forms.Padding(0, 3, 0, 6)
        lblCharOptions.Size = New System.Drawing.Size(423, 48)
        lblCharOptions.TabIndex = 5
        lblCharOptions.Text = "This section of Options allows you to set preferences that are specific to indivi" & _
            "dual characters. Change the Current Character drop-down to change the values for" & _
            " other currently loaded characters."
        pnlButtons.BackColor = System.Drawing.SystemColors.Control
        pnlButtons.Controls.Add(Me.btnCancel)
        pnlButtons.Controls.Add(Me.btnOK)
        pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        pnlButtons.Location = New System.Drawing.Point(0, 503)
        pnlButtons.Name = "pnlButtons"
        pnlButtons.Size = New System.Drawing.Size(439, 48)
        pnlButtons.TabIndex = 38
        btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnCancel.Location = New System.Drawing.Point(330, 13)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New System.Drawing.Size(97, 23)
        btnCancel.TabIndex = 1
        btnCancel.Text = "&Cancel"
        btnCancel.UseVisualStyleBackColor = True
        btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnOK.Location = New System.Drawing.Point(227, 13)
        btnOK.Name = "btnOK"
        btnOK.Size = New System.Drawing.Size(97, 23)
        btnOK.TabIndex = 0
        btnOK.Text = "&OK"
        btnOK.UseVisualStyleBackColor = True
        pnlErrors.BackColor = System.Drawing.SystemColors.Control
        pnlErrors.Controls.Add(Me.Errors)
        pnlErrors.Dock = System.Windows.Forms.DockStyle.Bottom
        pnlErrors.Location = New System.Drawing.Point(0, 455)
        pnlErrors.Name = "pnlErrors"
        pnlErrors.Size = New System.Drawing.Size(439, 48)
        pnlErrors.TabIndex = 39
        Errors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Errors.Location = New System.Drawing.Point(4, 4)
        Errors.Name = "Errors"
        Errors.Size = New System.Drawing.Size(431, 41)
        Errors.TabIndex = 12
        Errors.Visible = False
        Panel1.Controls.Add(Me.Button1)
        Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Panel1.Location = New System.Drawing.Point(3, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New System.Drawing.Size(398, 89)
        Panel1.TabIndex = 0
        Button1.Location = New System.Drawing.Point(3, 3)
        Button1.Name = "Button1"
        Button1.Size = New System.Drawing.Size(119, 24)
        Button1.TabIndex = 0
        Button1.Text = "Button1"
        Button1.UseVisualStyleBackColor = True
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(439, 551)
        Me.Controls.Add(Me.tabsItems)
        Me.Controls.Add(Me.pnlErrors)
        Me.Controls.Add(Me.pnlButtons)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(455, 300)
        Me.Name = "frmOptions"
        Me.Text = "Options"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        blockStartup.ResumeLayout(False)
        blockStartup.PerformLayout()
        blockCharacters.ResumeLayout(False)
        blockCharacters.PerformLayout()
        Me.Panel35.ResumeLayout(False)
        Me.Panel35.PerformLayout()
        Me.MiserOptionsBlock4.ResumeLayout(False)
        Me.MiserOptionsBlock4.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        blockExplainers.ResumeLayout(False)
        blockExplainers.PerformLayout()
        blockWindow.ResumeLayout(False)
        blockWindow.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        blockDisplay.ResumeLayout(False)
        blockDisplay.PerformLayout()
        Me.pnlHiddenTraitTranparency.ResumeLayout(False)
        Me.pnlHiddenTraitTranparency.PerformLayout()
        Me.pnlFormats.ResumeLayout(False)
        Me.pnlFormats.PerformLayout()
        Me.pnlCatOverrideOnHighlight.ResumeLayout(False)
        Me.UsrOptionsBlock1.ResumeLayout(False)
        Me.pnlChildrenSortOptions.ResumeLayout(False)
        Me.pnlChildrenSortOptions.PerformLayout()
        blockModifiers.ResumeLayout(False)
        blockModifiers.PerformLayout()
        blockDupes.ResumeLayout(False)
        blockDupes.PerformLayout()
        blockLogging.ResumeLayout(False)
        blockLogging.PerformLayout()
        blockPDFs.ResumeLayout(False)
        blockPDFs.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.Panel26.ResumeLayout(False)
        blockFolders.ResumeLayout(False)
        Me.Panel33.ResumeLayout(False)
        Me.Panel34.ResumeLayout(False)
        blockExperimental.ResumeLayout(False)
        blockExperimental.PerformLayout()
        CType(Me.tabsItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabsItems.ResumeLayout(False)
        Me.tabProgramOptions.ResumeLayout(False)
        Me.tabDefaultChar.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        blockExplainer.ResumeLayout(False)
        blockExplainer.PerformLayout()
        Me.MiserOptionsBlock2.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        blockDefaultCharSettings.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        blockDefaultExportSheets.ResumeLayout(False)
        Me.Panel28.ResumeLayout(False)
        blockDefaultCharCampaign.ResumeLayout(False)
        blockDefaultCharCampaign.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        blockDefaultCharActions.ResumeLayout(False)
        blockDefaultCharActions.PerformLayout()
        blockSymbols.ResumeLayout(False)
        blockSymbols.PerformLayout()
        blockLoadouts.ResumeLayout(False)
        blockLoadouts.PerformLayout()
        blockDefaultCharRules.ResumeLayout(False)
        blockDefaultCharRules.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tabCurChar.ResumeLayout(False)
        Me.tabCurChar.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.MiserOptionsBlock1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.MiserOptionsBlock3.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        blockCurCharInteractions.ResumeLayout(False)
        blockCurCharInteractions.PerformLayout()
        blockCurCharSymbols.ResumeLayout(False)
        blockCurCharSymbols.PerformLayout()
        blockCurCharLoadouts.ResumeLayout(False)
        blockCurCharLoadouts.PerformLayout()
        blockCurCharRules.ResumeLayout(False)
        blockCurCharRules.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        blockCurCharBoxNames.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        blockTraitListGrouping.ResumeLayout(False)
        Me.pnlTraitListGrouping.ResumeLayout(False)
        Me.pnlReset.ResumeLayout(False)
        Me.pnlChooseCurrentCharacter.ResumeLayout(False)
        Me.pnlChooseCurrentCharacter.PerformLayout()
        Me.pnlChooseCharInterior.ResumeLayout(False)
        Me.pnlChooser.ResumeLayout(False)
        Me.pnlChooser.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlErrors.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
