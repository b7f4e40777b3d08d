Partial Class usrSimpleEditArea
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrSimpleEditArea))
        Dim StringFormat2 As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Dim StringFormat1 As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Me.pnlEditArea = New System.Windows.Forms.Panel()
        Me.pnlUses = New System.Windows.Forms.Panel()
        Me.usrUses = New GCA5.usrUsesManager()
        Me.pnlBonusBuilder = New System.Windows.Forms.Panel()
        Me.pnlBBcontent = New System.Windows.Forms.Panel()
        Me.pnlBBbottom = New System.Windows.Forms.Panel()
        Me.lblBonusBuilder = New System.Windows.Forms.Label()
        Me.pnlBBtop = New System.Windows.Forms.Panel()
        Me.btnAddBonus = New System.Windows.Forms.Button()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlEditModes = New System.Windows.Forms.Panel()
        Me.btnEditModes = New System.Windows.Forms.Button()
        Me.usrRangedWeaponModes = New GCA5.usrDisplayWeaponModesRanged()
        Me.usrMeleeWeaponModes = New GCA5.usrDisplayWeaponModesMelee()
        Me.pnlArmorCurrent = New System.Windows.Forms.Panel()
        Me.ahlDRNotesCurrent = New GCA5.MiserAutoHeightLabel()
        Me.lblArmorBottomCurrent = New System.Windows.Forms.Label()
        Me.lblArmorCurrent = New System.Windows.Forms.Label()
        Me.txtLocationCurrent = New System.Windows.Forms.TextBox()
        Me.lblDRNotesCurrent = New System.Windows.Forms.Label()
        Me.lblDRCurrent = New System.Windows.Forms.Label()
        Me.bbDamageTypesCurrent = New GCA5.MiserBBCodeLabel()
        Me.lblLocationCurrent = New System.Windows.Forms.Label()
        Me.txtDRCurrent = New System.Windows.Forms.TextBox()
        Me.txtDBCurrent = New System.Windows.Forms.TextBox()
        Me.btnDRHelpCurrent = New System.Windows.Forms.Button()
        Me.lblDBCurrent = New System.Windows.Forms.Label()
        Me.pnlArmor = New System.Windows.Forms.Panel()
        Me.lblArmorBottom = New System.Windows.Forms.Label()
        Me.lblArmor = New System.Windows.Forms.Label()
        Me.lblDRNotes = New System.Windows.Forms.Label()
        Me.txtDRNotes = New System.Windows.Forms.TextBox()
        Me.btnDRHelp = New System.Windows.Forms.Button()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.bbDamageTypes = New GCA5.MiserBBCodeLabel()
        Me.txtDB = New System.Windows.Forms.TextBox()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.txtDR = New System.Windows.Forms.TextBox()
        Me.lblDR = New System.Windows.Forms.Label()
        Me.pnlLinks = New System.Windows.Forms.Panel()
        Me.txtLinkedFrom = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtLinked = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblSpacer = New System.Windows.Forms.Label()
        Me.pnlDamageBasedOn = New System.Windows.Forms.Panel()
        Me.cmbDamageBasedOn = New System.Windows.Forms.ComboBox()
        Me.lblDamageBasedOn = New System.Windows.Forms.Label()
        Me.chkSetIndividually = New System.Windows.Forms.CheckBox()
        Me.pnlCheckboxes = New System.Windows.Forms.Panel()
        Me.pnlAltAttacks = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lstChildren = New System.Windows.Forms.ListBox()
        Me.lblNumAltAttacks = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAltSlots = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCompatCheck = New System.Windows.Forms.Label()
        Me.chkOptSpec = New System.Windows.Forms.CheckBox()
        Me.chkGMSheet = New System.Windows.Forms.CheckBox()
        Me.chkNoDisads = New System.Windows.Forms.CheckBox()
        Me.chkAltAttack = New System.Windows.Forms.CheckBox()
        Me.chkParentModsToChildMods = New System.Windows.Forms.CheckBox()
        Me.pnlWhere = New System.Windows.Forms.Panel()
        Me.txtWhereEdit = New System.Windows.Forms.TextBox()
        Me.lblWhereEdit = New System.Windows.Forms.Label()
        Me.pnlConditionalsList = New System.Windows.Forms.Panel()
        Me.txtConditionals = New System.Windows.Forms.TextBox()
        Me.lblConditionals = New System.Windows.Forms.Label()
        Me.pnlBonusesList = New System.Windows.Forms.Panel()
        Me.txtBonuses = New System.Windows.Forms.TextBox()
        Me.lblBonuses = New System.Windows.Forms.Label()
        Me.pnlConditionalBonusesGenerated = New System.Windows.Forms.Panel()
        Me.txtGivesConditionals = New System.Windows.Forms.TextBox()
        Me.lblGivesConditionals = New System.Windows.Forms.Label()
        Me.pnlConditional = New System.Windows.Forms.Panel()
        Me.txtConditionalsEdit = New System.Windows.Forms.TextBox()
        Me.lblConditionalsEdit = New System.Windows.Forms.Label()
        Me.pnlBonusesGenerated = New System.Windows.Forms.Panel()
        Me.txtGives = New System.Windows.Forms.TextBox()
        Me.lblGives = New System.Windows.Forms.Label()
        Me.btnTargets = New System.Windows.Forms.Button()
        Me.pnlGives = New System.Windows.Forms.Panel()
        Me.txtGivesEdit = New System.Windows.Forms.TextBox()
        Me.lblGivesEdit = New System.Windows.Forms.Label()
        Me.pnlCurrentTaboos = New System.Windows.Forms.Panel()
        Me.txtTaboos = New System.Windows.Forms.TextBox()
        Me.lblTaboos = New System.Windows.Forms.Label()
        Me.pnlTaboo = New System.Windows.Forms.Panel()
        Me.txtTabooEdit = New System.Windows.Forms.TextBox()
        Me.lblTabooEdit = New System.Windows.Forms.Label()
        Me.pnlStillNeeded = New System.Windows.Forms.Panel()
        Me.txtNeeds = New System.Windows.Forms.TextBox()
        Me.lblNeeds = New System.Windows.Forms.Label()
        Me.pnlNeeds = New System.Windows.Forms.Panel()
        Me.txtNeedsEdit = New System.Windows.Forms.TextBox()
        Me.lblNeedsEdit = New System.Windows.Forms.Label()
        Me.pnlDefaultedFrom = New System.Windows.Forms.Panel()
        Me.txtDefaultedFrom = New System.Windows.Forms.TextBox()
        Me.lblDefaultedFrom = New System.Windows.Forms.Label()
        Me.pnlDefault = New System.Windows.Forms.Panel()
        Me.txtDefaultEdit = New System.Windows.Forms.TextBox()
        Me.lblDefaultEdit = New System.Windows.Forms.Label()
        Me.pnlNotes = New System.Windows.Forms.Panel()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.pnlPage = New System.Windows.Forms.Panel()
        Me.txtPage = New System.Windows.Forms.TextBox()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.pnlDescription = New System.Windows.Forms.Panel()
        Me.rtfDescription = New GCA5.MiserSimpleRTFEditor()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.pnlUserNotes = New System.Windows.Forms.Panel()
        Me.rtfUserNotes = New GCA5.MiserSimpleRTFEditor()
        Me.lblUserNotes = New System.Windows.Forms.Label()
        Me.pnlFamiliarities = New System.Windows.Forms.Panel()
        Me.txtFamiliarities = New System.Windows.Forms.TextBox()
        Me.lblFamiliarities = New System.Windows.Forms.Label()
        Me.pnlModifiers = New System.Windows.Forms.Panel()
        Me.AppliedMods = New GCA5.usrModifiersApplied()
        Me.txtMods = New System.Windows.Forms.TextBox()
        Me.lblMods = New System.Windows.Forms.Label()
        Me.btnModifiers = New System.Windows.Forms.Button()
        Me.pnlAttributeDisplay = New System.Windows.Forms.Panel()
        Me.txtMainWin = New System.Windows.Forms.TextBox()
        Me.lblMainWin = New System.Windows.Forms.Label()
        Me.chkDisplayAdditional = New System.Windows.Forms.CheckBox()
        Me.chkMainWin = New System.Windows.Forms.CheckBox()
        Me.pnlNameCostTL = New System.Windows.Forms.Panel()
        Me.lblLevelName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.txtPoints = New System.Windows.Forms.TextBox()
        Me.lblTL = New System.Windows.Forms.Label()
        Me.txtTL = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNameExt = New System.Windows.Forms.TextBox()
        Me.lblPoints = New System.Windows.Forms.Label()
        Me.btnUpDown = New GCA5.usrIncDecButtons()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.lblCost = New System.Windows.Forms.Label()
        Me.txtCost = New System.Windows.Forms.TextBox()
        Me.txtWeight = New System.Windows.Forms.TextBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblWeight = New System.Windows.Forms.Label()
        Me.Errors = New GCA5.usrErrorLister()
        Me.pnlEditArea.SuspendLayout()
        Me.pnlUses.SuspendLayout()
        Me.pnlBonusBuilder.SuspendLayout()
        Me.pnlBBbottom.SuspendLayout()
        Me.pnlBBtop.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.pnlEditModes.SuspendLayout()
        Me.pnlArmorCurrent.SuspendLayout()
        Me.pnlArmor.SuspendLayout()
        Me.pnlLinks.SuspendLayout()
        Me.pnlDamageBasedOn.SuspendLayout()
        Me.pnlCheckboxes.SuspendLayout()
        Me.pnlAltAttacks.SuspendLayout()
        Me.pnlWhere.SuspendLayout()
        Me.pnlConditionalsList.SuspendLayout()
        Me.pnlBonusesList.SuspendLayout()
        Me.pnlConditionalBonusesGenerated.SuspendLayout()
        Me.pnlConditional.SuspendLayout()
        Me.pnlBonusesGenerated.SuspendLayout()
        Me.pnlGives.SuspendLayout()
        Me.pnlCurrentTaboos.SuspendLayout()
        Me.pnlTaboo.SuspendLayout()
        Me.pnlStillNeeded.SuspendLayout()
        Me.pnlNeeds.SuspendLayout()
        Me.pnlDefaultedFrom.SuspendLayout()
        Me.pnlDefault.SuspendLayout()
        Me.pnlNotes.SuspendLayout()
        Me.pnlPage.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.pnlUserNotes.SuspendLayout()
        Me.pnlFamiliarities.SuspendLayout()
        Me.pnlModifiers.SuspendLayout()
        Me.pnlAttributeDisplay.SuspendLayout()
        Me.pnlNameCostTL.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEditArea
        '
        Me.pnlEditArea.AutoScroll = True
        Me.pnlEditArea.Controls.Add(Me.pnlUses)
        Me.pnlEditArea.Controls.Add(Me.pnlBonusBuilder)
        Me.pnlEditArea.Controls.Add(Me.pnlEditModes)
        Me.pnlEditArea.Controls.Add(Me.usrRangedWeaponModes)
        Me.pnlEditArea.Controls.Add(Me.usrMeleeWeaponModes)
        Me.pnlEditArea.Controls.Add(Me.pnlArmorCurrent)
        Me.pnlEditArea.Controls.Add(Me.pnlArmor)
        Me.pnlEditArea.Controls.Add(Me.pnlLinks)
        Me.pnlEditArea.Controls.Add(Me.lblSpacer)
        Me.pnlEditArea.Controls.Add(Me.pnlDamageBasedOn)
        Me.pnlEditArea.Controls.Add(Me.pnlCheckboxes)
        Me.pnlEditArea.Controls.Add(Me.pnlWhere)
        Me.pnlEditArea.Controls.Add(Me.pnlConditionalsList)
        Me.pnlEditArea.Controls.Add(Me.pnlBonusesList)
        Me.pnlEditArea.Controls.Add(Me.pnlConditionalBonusesGenerated)
        Me.pnlEditArea.Controls.Add(Me.pnlConditional)
        Me.pnlEditArea.Controls.Add(Me.pnlBonusesGenerated)
        Me.pnlEditArea.Controls.Add(Me.pnlGives)
        Me.pnlEditArea.Controls.Add(Me.pnlCurrentTaboos)
        Me.pnlEditArea.Controls.Add(Me.pnlTaboo)
        Me.pnlEditArea.Controls.Add(Me.pnlStillNeeded)
        Me.pnlEditArea.Controls.Add(Me.pnlNeeds)
        Me.pnlEditArea.Controls.Add(Me.pnlDefaultedFrom)
        Me.pnlEditArea.Controls.Add(Me.pnlDefault)
        Me.pnlEditArea.Controls.Add(Me.pnlNotes)
        Me.pnlEditArea.Controls.Add(Me.pnlPage)
        Me.pnlEditArea.Controls.Add(Me.pnlDescription)
        Me.pnlEditArea.Controls.Add(Me.pnlUserNotes)
        Me.pnlEditArea.Controls.Add(Me.pnlFamiliarities)
        Me.pnlEditArea.Controls.Add(Me.pnlModifiers)
        Me.pnlEditArea.Controls.Add(Me.pnlAttributeDisplay)
        Me.pnlEditArea.Controls.Add(Me.pnlNameCostTL)
        Me.pnlEditArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEditArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlEditArea.Name = "pnlEditArea"
        Me.pnlEditArea.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.pnlEditArea.Size = New System.Drawing.Size(799, 763)
        Me.pnlEditArea.TabIndex = 109
        '
        'pnlUses
        '
        Me.pnlUses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlUses.Controls.Add(Me.usrUses)
        Me.pnlUses.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUses.Location = New System.Drawing.Point(0, 1987)
        Me.pnlUses.Name = "pnlUses"
        Me.pnlUses.Size = New System.Drawing.Size(782, 153)
        Me.pnlUses.TabIndex = 113
        '
        'usrUses
        '
        Me.usrUses.BackColor = System.Drawing.SystemColors.ControlDark
        Me.usrUses.Dock = System.Windows.Forms.DockStyle.Left
        Me.usrUses.Location = New System.Drawing.Point(0, 0)
        Me.usrUses.Name = "usrUses"
        Me.usrUses.Size = New System.Drawing.Size(465, 151)
        Me.usrUses.TabIndex = 0
        '
        'pnlBonusBuilder
        '
        Me.pnlBonusBuilder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBonusBuilder.Controls.Add(Me.pnlBBcontent)
        Me.pnlBonusBuilder.Controls.Add(Me.pnlBBbottom)
        Me.pnlBonusBuilder.Controls.Add(Me.pnlBBtop)
        Me.pnlBonusBuilder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBonusBuilder.Location = New System.Drawing.Point(0, 1688)
        Me.pnlBonusBuilder.Name = "pnlBonusBuilder"
        Me.pnlBonusBuilder.Size = New System.Drawing.Size(782, 299)
        Me.pnlBonusBuilder.TabIndex = 112
        '
        'pnlBBcontent
        '
        Me.pnlBBcontent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBBcontent.Location = New System.Drawing.Point(0, 30)
        Me.pnlBBcontent.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBBcontent.Name = "pnlBBcontent"
        Me.pnlBBcontent.Size = New System.Drawing.Size(780, 248)
        Me.pnlBBcontent.TabIndex = 57
        '
        'pnlBBbottom
        '
        Me.pnlBBbottom.AutoSize = True
        Me.pnlBBbottom.Controls.Add(Me.lblBonusBuilder)
        Me.pnlBBbottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBBbottom.Location = New System.Drawing.Point(0, 278)
        Me.pnlBBbottom.Name = "pnlBBbottom"
        Me.pnlBBbottom.Size = New System.Drawing.Size(780, 19)
        Me.pnlBBbottom.TabIndex = 56
        '
        'lblBonusBuilder
        '
        Me.lblBonusBuilder.Location = New System.Drawing.Point(0, 3)
        Me.lblBonusBuilder.Margin = New System.Windows.Forms.Padding(3)
        Me.lblBonusBuilder.Name = "lblBonusBuilder"
        Me.lblBonusBuilder.Size = New System.Drawing.Size(466, 13)
        Me.lblBonusBuilder.TabIndex = 55
        Me.lblBonusBuilder.Text = " No entries."
        '
        'pnlBBtop
        '
        Me.pnlBBtop.AutoSize = True
        Me.pnlBBtop.BackColor = System.Drawing.Color.Black
        Me.pnlBBtop.Controls.Add(Me.btnAddBonus)
        Me.pnlBBtop.Controls.Add(Me.pnlHeader)
        Me.pnlBBtop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBBtop.Location = New System.Drawing.Point(0, 0)
        Me.pnlBBtop.Name = "pnlBBtop"
        Me.pnlBBtop.Size = New System.Drawing.Size(780, 30)
        Me.pnlBBtop.TabIndex = 58
        '
        'btnAddBonus
        '
        Me.btnAddBonus.Image = My.Resources.Resources.alpha_16_plus
        Me.btnAddBonus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddBonus.Location = New System.Drawing.Point(473, 2)
        Me.btnAddBonus.Name = "btnAddBonus"
        Me.btnAddBonus.Size = New System.Drawing.Size(97, 23)
        Me.btnAddBonus.TabIndex = 69
        Me.btnAddBonus.Text = "Add Entry"
        Me.btnAddBonus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddBonus.UseVisualStyleBackColor = True
        '
        'pnlHeader
        '
        Me.pnlHeader.AutoSize = True
        Me.pnlHeader.BackColor = System.Drawing.Color.Black
        Me.pnlHeader.Controls.Add(Me.Label6)
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(466, 27)
        Me.pnlHeader.TabIndex = 57
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Black
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(3, 2)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 22)
        Me.Label6.TabIndex = 56
        Me.Label6.Text = "Gives Builder"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlEditModes
        '
        Me.pnlEditModes.Controls.Add(Me.btnEditModes)
        Me.pnlEditModes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEditModes.Location = New System.Drawing.Point(0, 1653)
        Me.pnlEditModes.Name = "pnlEditModes"
        Me.pnlEditModes.Size = New System.Drawing.Size(782, 35)
        Me.pnlEditModes.TabIndex = 111
        '
        'btnEditModes
        '
        Me.btnEditModes.Location = New System.Drawing.Point(3, 6)
        Me.btnEditModes.Name = "btnEditModes"
        Me.btnEditModes.Size = New System.Drawing.Size(97, 23)
        Me.btnEditModes.TabIndex = 66
        Me.btnEditModes.Text = "Edit Modes"
        Me.btnEditModes.UseVisualStyleBackColor = True
        '
        'usrRangedWeaponModes
        '
        Me.usrRangedWeaponModes.AllowSetDamageBasedOn = False
        Me.usrRangedWeaponModes.AutoSize = True
        Me.usrRangedWeaponModes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.usrRangedWeaponModes.BackColor = System.Drawing.Color.White
        Me.usrRangedWeaponModes.BackgroundColor = System.Drawing.Color.White
        Me.usrRangedWeaponModes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.usrRangedWeaponModes.Dock = System.Windows.Forms.DockStyle.Top
        Me.usrRangedWeaponModes.EditItem = Nothing
        Me.usrRangedWeaponModes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.usrRangedWeaponModes.Location = New System.Drawing.Point(0, 1616)
        Me.usrRangedWeaponModes.ModeBackgroundColor = System.Drawing.Color.White
        Me.usrRangedWeaponModes.ModeBorderColor = System.Drawing.Color.White
        Me.usrRangedWeaponModes.ModeBorderColorAlt = System.Drawing.SystemColors.ControlLight
        Me.usrRangedWeaponModes.ModeShadeColor = System.Drawing.Color.White
        Me.usrRangedWeaponModes.ModeShadeColorAlt = System.Drawing.SystemColors.ControlLight
        Me.usrRangedWeaponModes.ModeTextColor = System.Drawing.Color.Black
        Me.usrRangedWeaponModes.ModeTextColorAlt = System.Drawing.Color.Black
        Me.usrRangedWeaponModes.Name = "usrRangedWeaponModes"
        Me.usrRangedWeaponModes.ShowLC = False
        Me.usrRangedWeaponModes.ShowMalf = False
        Me.usrRangedWeaponModes.Size = New System.Drawing.Size(782, 37)
        Me.usrRangedWeaponModes.SubheadShadeColor = System.Drawing.Color.Gray
        Me.usrRangedWeaponModes.SubheadTextColor = System.Drawing.Color.White
        Me.usrRangedWeaponModes.TabIndex = 63
        Me.usrRangedWeaponModes.TitleShadeColor = System.Drawing.Color.Black
        Me.usrRangedWeaponModes.TitleTextColor = System.Drawing.Color.White
        '
        'usrMeleeWeaponModes
        '
        Me.usrMeleeWeaponModes.AllowSetDamageBasedOn = False
        Me.usrMeleeWeaponModes.AutoSize = True
        Me.usrMeleeWeaponModes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.usrMeleeWeaponModes.BackColor = System.Drawing.Color.White
        Me.usrMeleeWeaponModes.BackgroundColor = System.Drawing.Color.White
        Me.usrMeleeWeaponModes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.usrMeleeWeaponModes.Dock = System.Windows.Forms.DockStyle.Top
        Me.usrMeleeWeaponModes.EditItem = Nothing
        Me.usrMeleeWeaponModes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.usrMeleeWeaponModes.Location = New System.Drawing.Point(0, 1579)
        Me.usrMeleeWeaponModes.ModeBackgroundColor = System.Drawing.Color.White
        Me.usrMeleeWeaponModes.ModeBorderColor = System.Drawing.Color.White
        Me.usrMeleeWeaponModes.ModeBorderColorAlt = System.Drawing.SystemColors.ControlLight
        Me.usrMeleeWeaponModes.ModeShadeColor = System.Drawing.Color.White
        Me.usrMeleeWeaponModes.ModeShadeColorAlt = System.Drawing.SystemColors.ControlLight
        Me.usrMeleeWeaponModes.ModeTextColor = System.Drawing.Color.Black
        Me.usrMeleeWeaponModes.ModeTextColorAlt = System.Drawing.Color.Black
        Me.usrMeleeWeaponModes.Name = "usrMeleeWeaponModes"
        Me.usrMeleeWeaponModes.ShowBreak = False
        Me.usrMeleeWeaponModes.Size = New System.Drawing.Size(782, 37)
        Me.usrMeleeWeaponModes.SubheadShadeColor = System.Drawing.Color.Gray
        Me.usrMeleeWeaponModes.SubheadTextColor = System.Drawing.Color.White
        Me.usrMeleeWeaponModes.TabIndex = 62
        Me.usrMeleeWeaponModes.TitleShadeColor = System.Drawing.Color.Black
        Me.usrMeleeWeaponModes.TitleTextColor = System.Drawing.Color.White
        '
        'pnlArmorCurrent
        '
        Me.pnlArmorCurrent.Controls.Add(Me.ahlDRNotesCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.lblArmorBottomCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.lblArmorCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.txtLocationCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.lblDRNotesCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.lblDRCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.bbDamageTypesCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.lblLocationCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.txtDRCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.txtDBCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.btnDRHelpCurrent)
        Me.pnlArmorCurrent.Controls.Add(Me.lblDBCurrent)
        Me.pnlArmorCurrent.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlArmorCurrent.Location = New System.Drawing.Point(0, 1404)
        Me.pnlArmorCurrent.Name = "pnlArmorCurrent"
        Me.pnlArmorCurrent.Size = New System.Drawing.Size(782, 175)
        Me.pnlArmorCurrent.TabIndex = 115
        '
        'ahlDRNotesCurrent
        '
        Me.ahlDRNotesCurrent.Location = New System.Drawing.Point(106, 97)
        Me.ahlDRNotesCurrent.Name = "ahlDRNotesCurrent"
        Me.ahlDRNotesCurrent.Size = New System.Drawing.Size(360, 13)
        Me.ahlDRNotesCurrent.TabIndex = 80
        Me.ahlDRNotesCurrent.Text = "MiserAutoHeightLabel1"
        '
        'lblArmorBottomCurrent
        '
        Me.lblArmorBottomCurrent.BackColor = System.Drawing.Color.Cyan
        Me.lblArmorBottomCurrent.ForeColor = System.Drawing.Color.Black
        Me.lblArmorBottomCurrent.Location = New System.Drawing.Point(0, 143)
        Me.lblArmorBottomCurrent.Name = "lblArmorBottomCurrent"
        Me.lblArmorBottomCurrent.Size = New System.Drawing.Size(467, 5)
        Me.lblArmorBottomCurrent.TabIndex = 79
        Me.lblArmorBottomCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArmorCurrent
        '
        Me.lblArmorCurrent.BackColor = System.Drawing.Color.Cyan
        Me.lblArmorCurrent.ForeColor = System.Drawing.Color.Black
        Me.lblArmorCurrent.Location = New System.Drawing.Point(0, 0)
        Me.lblArmorCurrent.Name = "lblArmorCurrent"
        Me.lblArmorCurrent.Size = New System.Drawing.Size(467, 19)
        Me.lblArmorCurrent.TabIndex = 78
        Me.lblArmorCurrent.Text = "Armor (including modifiers and bonuses)"
        Me.lblArmorCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLocationCurrent
        '
        Me.txtLocationCurrent.Location = New System.Drawing.Point(106, 22)
        Me.txtLocationCurrent.Name = "txtLocationCurrent"
        Me.txtLocationCurrent.ReadOnly = True
        Me.txtLocationCurrent.Size = New System.Drawing.Size(360, 20)
        Me.txtLocationCurrent.TabIndex = 72
        '
        'lblDRNotesCurrent
        '
        Me.lblDRNotesCurrent.Location = New System.Drawing.Point(16, 97)
        Me.lblDRNotesCurrent.Name = "lblDRNotesCurrent"
        Me.lblDRNotesCurrent.Size = New System.Drawing.Size(84, 13)
        Me.lblDRNotesCurrent.TabIndex = 77
        Me.lblDRNotesCurrent.Text = "DR Notes"
        Me.lblDRNotesCurrent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDRCurrent
        '
        Me.lblDRCurrent.Location = New System.Drawing.Point(16, 51)
        Me.lblDRCurrent.Name = "lblDRCurrent"
        Me.lblDRCurrent.Size = New System.Drawing.Size(84, 13)
        Me.lblDRCurrent.TabIndex = 60
        Me.lblDRCurrent.Text = "DR"
        Me.lblDRCurrent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'bbDamageTypesCurrent
        '
        Me.bbDamageTypesCurrent.AccessibleName = "MiserBBCodeLabel1"
        Me.bbDamageTypesCurrent.DrawLineRules = False
        Me.bbDamageTypesCurrent.DrawTextBounds = False
        Me.bbDamageTypesCurrent.Location = New System.Drawing.Point(106, 74)
        Me.bbDamageTypesCurrent.Name = "bbDamageTypesCurrent"
        Me.bbDamageTypesCurrent.ParagraphExtraSpace = 0
        Me.bbDamageTypesCurrent.ParagraphSpacingFactor = 1.5!
        Me.bbDamageTypesCurrent.Size = New System.Drawing.Size(361, 16)
        StringFormat2.Alignment = System.Drawing.StringAlignment.Near
        StringFormat2.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
                    Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        StringFormat2.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat2.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat2.Trimming = System.Drawing.StringTrimming.None
        Me.bbDamageTypesCurrent.StringFormat = StringFormat2
        Me.bbDamageTypesCurrent.TabIndex = 70
        Me.bbDamageTypesCurrent.TabSpacing = 15
        Me.bbDamageTypesCurrent.Text = "MiserBBCodeLabel1"
        '
        'lblLocationCurrent
        '
        Me.lblLocationCurrent.Location = New System.Drawing.Point(16, 25)
        Me.lblLocationCurrent.Name = "lblLocationCurrent"
        Me.lblLocationCurrent.Size = New System.Drawing.Size(84, 13)
        Me.lblLocationCurrent.TabIndex = 71
        Me.lblLocationCurrent.Text = "Location"
        Me.lblLocationCurrent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDRCurrent
        '
        Me.txtDRCurrent.Location = New System.Drawing.Point(106, 48)
        Me.txtDRCurrent.Name = "txtDRCurrent"
        Me.txtDRCurrent.ReadOnly = True
        Me.txtDRCurrent.Size = New System.Drawing.Size(326, 20)
        Me.txtDRCurrent.TabIndex = 66
        '
        'txtDBCurrent
        '
        Me.txtDBCurrent.Location = New System.Drawing.Point(106, 120)
        Me.txtDBCurrent.Name = "txtDBCurrent"
        Me.txtDBCurrent.ReadOnly = True
        Me.txtDBCurrent.Size = New System.Drawing.Size(360, 20)
        Me.txtDBCurrent.TabIndex = 68
        '
        'btnDRHelpCurrent
        '
        Me.btnDRHelpCurrent.Image = My.Resources.Resources.alpha_16_help
        Me.btnDRHelpCurrent.Location = New System.Drawing.Point(438, 46)
        Me.btnDRHelpCurrent.Name = "btnDRHelpCurrent"
        Me.btnDRHelpCurrent.Size = New System.Drawing.Size(28, 23)
        Me.btnDRHelpCurrent.TabIndex = 74
        Me.btnDRHelpCurrent.Text = "..."
        Me.btnDRHelpCurrent.UseVisualStyleBackColor = True
        '
        'lblDBCurrent
        '
        Me.lblDBCurrent.Location = New System.Drawing.Point(16, 123)
        Me.lblDBCurrent.Name = "lblDBCurrent"
        Me.lblDBCurrent.Size = New System.Drawing.Size(84, 13)
        Me.lblDBCurrent.TabIndex = 67
        Me.lblDBCurrent.Text = "DB"
        Me.lblDBCurrent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlArmor
        '
        Me.pnlArmor.Controls.Add(Me.lblArmorBottom)
        Me.pnlArmor.Controls.Add(Me.lblArmor)
        Me.pnlArmor.Controls.Add(Me.lblDRNotes)
        Me.pnlArmor.Controls.Add(Me.txtDRNotes)
        Me.pnlArmor.Controls.Add(Me.btnDRHelp)
        Me.pnlArmor.Controls.Add(Me.txtLocation)
        Me.pnlArmor.Controls.Add(Me.Label7)
        Me.pnlArmor.Controls.Add(Me.bbDamageTypes)
        Me.pnlArmor.Controls.Add(Me.txtDB)
        Me.pnlArmor.Controls.Add(Me.lblDB)
        Me.pnlArmor.Controls.Add(Me.txtDR)
        Me.pnlArmor.Controls.Add(Me.lblDR)
        Me.pnlArmor.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlArmor.Location = New System.Drawing.Point(0, 1221)
        Me.pnlArmor.Name = "pnlArmor"
        Me.pnlArmor.Size = New System.Drawing.Size(782, 183)
        Me.pnlArmor.TabIndex = 114
        '
        'lblArmorBottom
        '
        Me.lblArmorBottom.BackColor = System.Drawing.Color.Cyan
        Me.lblArmorBottom.ForeColor = System.Drawing.Color.Black
        Me.lblArmorBottom.Location = New System.Drawing.Point(0, 159)
        Me.lblArmorBottom.Name = "lblArmorBottom"
        Me.lblArmorBottom.Size = New System.Drawing.Size(467, 5)
        Me.lblArmorBottom.TabIndex = 80
        Me.lblArmorBottom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArmor
        '
        Me.lblArmor.BackColor = System.Drawing.Color.Cyan
        Me.lblArmor.ForeColor = System.Drawing.Color.Black
        Me.lblArmor.Location = New System.Drawing.Point(0, 0)
        Me.lblArmor.Name = "lblArmor"
        Me.lblArmor.Size = New System.Drawing.Size(467, 19)
        Me.lblArmor.TabIndex = 79
        Me.lblArmor.Text = "Armor (before modifiers and bonuses)"
        Me.lblArmor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDRNotes
        '
        Me.lblDRNotes.Location = New System.Drawing.Point(3, 97)
        Me.lblDRNotes.Name = "lblDRNotes"
        Me.lblDRNotes.Size = New System.Drawing.Size(97, 13)
        Me.lblDRNotes.TabIndex = 75
        Me.lblDRNotes.Text = "DR Notes"
        Me.lblDRNotes.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDRNotes
        '
        Me.txtDRNotes.Location = New System.Drawing.Point(106, 94)
        Me.txtDRNotes.Multiline = True
        Me.txtDRNotes.Name = "txtDRNotes"
        Me.txtDRNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDRNotes.Size = New System.Drawing.Size(360, 36)
        Me.txtDRNotes.TabIndex = 74
        '
        'btnDRHelp
        '
        Me.btnDRHelp.Image = My.Resources.Resources.alpha_16_help
        Me.btnDRHelp.Location = New System.Drawing.Point(438, 46)
        Me.btnDRHelp.Name = "btnDRHelp"
        Me.btnDRHelp.Size = New System.Drawing.Size(28, 23)
        Me.btnDRHelp.TabIndex = 73
        Me.btnDRHelp.Text = "..."
        Me.btnDRHelp.UseVisualStyleBackColor = True
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(106, 22)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(360, 20)
        Me.txtLocation.TabIndex = 72
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 13)
        Me.Label7.TabIndex = 71
        Me.Label7.Text = "Location"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'bbDamageTypes
        '
        Me.bbDamageTypes.AccessibleName = "MiserBBCodeLabel1"
        Me.bbDamageTypes.DrawLineRules = False
        Me.bbDamageTypes.DrawTextBounds = False
        Me.bbDamageTypes.Location = New System.Drawing.Point(106, 74)
        Me.bbDamageTypes.Name = "bbDamageTypes"
        Me.bbDamageTypes.ParagraphExtraSpace = 0
        Me.bbDamageTypes.ParagraphSpacingFactor = 1.5!
        Me.bbDamageTypes.Size = New System.Drawing.Size(361, 16)
        StringFormat1.Alignment = System.Drawing.StringAlignment.Near
        StringFormat1.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
                    Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        StringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat1.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat1.Trimming = System.Drawing.StringTrimming.None
        Me.bbDamageTypes.StringFormat = StringFormat1
        Me.bbDamageTypes.TabIndex = 70
        Me.bbDamageTypes.TabSpacing = 15
        Me.bbDamageTypes.Text = "MiserBBCodeLabel1"
        '
        'txtDB
        '
        Me.txtDB.Location = New System.Drawing.Point(106, 136)
        Me.txtDB.Name = "txtDB"
        Me.txtDB.Size = New System.Drawing.Size(360, 20)
        Me.txtDB.TabIndex = 68
        '
        'lblDB
        '
        Me.lblDB.Location = New System.Drawing.Point(3, 139)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(97, 13)
        Me.lblDB.TabIndex = 67
        Me.lblDB.Text = "DB"
        Me.lblDB.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDR
        '
        Me.txtDR.Location = New System.Drawing.Point(106, 48)
        Me.txtDR.Name = "txtDR"
        Me.txtDR.Size = New System.Drawing.Size(326, 20)
        Me.txtDR.TabIndex = 66
        '
        'lblDR
        '
        Me.lblDR.Location = New System.Drawing.Point(3, 51)
        Me.lblDR.Name = "lblDR"
        Me.lblDR.Size = New System.Drawing.Size(97, 13)
        Me.lblDR.TabIndex = 60
        Me.lblDR.Text = "DR"
        Me.lblDR.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlLinks
        '
        Me.pnlLinks.Controls.Add(Me.txtLinkedFrom)
        Me.pnlLinks.Controls.Add(Me.Label9)
        Me.pnlLinks.Controls.Add(Me.txtLinked)
        Me.pnlLinks.Controls.Add(Me.Label8)
        Me.pnlLinks.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLinks.Location = New System.Drawing.Point(0, 1167)
        Me.pnlLinks.Name = "pnlLinks"
        Me.pnlLinks.Size = New System.Drawing.Size(782, 54)
        Me.pnlLinks.TabIndex = 116
        '
        'txtLinkedFrom
        '
        Me.txtLinkedFrom.Location = New System.Drawing.Point(106, 29)
        Me.txtLinkedFrom.Name = "txtLinkedFrom"
        Me.txtLinkedFrom.ReadOnly = True
        Me.txtLinkedFrom.Size = New System.Drawing.Size(360, 20)
        Me.txtLinkedFrom.TabIndex = 57
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(3, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(97, 13)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "Linked From"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtLinked
        '
        Me.txtLinked.Location = New System.Drawing.Point(106, 3)
        Me.txtLinked.Name = "txtLinked"
        Me.txtLinked.ReadOnly = True
        Me.txtLinked.Size = New System.Drawing.Size(360, 20)
        Me.txtLinked.TabIndex = 55
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(3, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 13)
        Me.Label8.TabIndex = 54
        Me.Label8.Text = "Linked To"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSpacer
        '
        Me.lblSpacer.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer.Location = New System.Drawing.Point(0, 1161)
        Me.lblSpacer.Name = "lblSpacer"
        Me.lblSpacer.Size = New System.Drawing.Size(782, 6)
        Me.lblSpacer.TabIndex = 64
        Me.lblSpacer.Text = "   "
        '
        'pnlDamageBasedOn
        '
        Me.pnlDamageBasedOn.Controls.Add(Me.cmbDamageBasedOn)
        Me.pnlDamageBasedOn.Controls.Add(Me.lblDamageBasedOn)
        Me.pnlDamageBasedOn.Controls.Add(Me.chkSetIndividually)
        Me.pnlDamageBasedOn.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDamageBasedOn.Location = New System.Drawing.Point(0, 1133)
        Me.pnlDamageBasedOn.Name = "pnlDamageBasedOn"
        Me.pnlDamageBasedOn.Size = New System.Drawing.Size(782, 28)
        Me.pnlDamageBasedOn.TabIndex = 84
        '
        'cmbDamageBasedOn
        '
        Me.cmbDamageBasedOn.FormattingEnabled = True
        Me.cmbDamageBasedOn.Location = New System.Drawing.Point(106, 3)
        Me.cmbDamageBasedOn.Name = "cmbDamageBasedOn"
        Me.cmbDamageBasedOn.Size = New System.Drawing.Size(360, 21)
        Me.cmbDamageBasedOn.TabIndex = 61
        '
        'lblDamageBasedOn
        '
        Me.lblDamageBasedOn.Location = New System.Drawing.Point(3, 6)
        Me.lblDamageBasedOn.Name = "lblDamageBasedOn"
        Me.lblDamageBasedOn.Size = New System.Drawing.Size(97, 13)
        Me.lblDamageBasedOn.TabIndex = 60
        Me.lblDamageBasedOn.Text = "Damage Based On"
        Me.lblDamageBasedOn.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkSetIndividually
        '
        Me.chkSetIndividually.AutoSize = True
        Me.chkSetIndividually.Location = New System.Drawing.Point(472, 5)
        Me.chkSetIndividually.Name = "chkSetIndividually"
        Me.chkSetIndividually.Size = New System.Drawing.Size(88, 17)
        Me.chkSetIndividually.TabIndex = 65
        Me.chkSetIndividually.Text = "Show Modes"
        Me.chkSetIndividually.UseVisualStyleBackColor = True
        '
        'pnlCheckboxes
        '
        Me.pnlCheckboxes.Controls.Add(Me.pnlAltAttacks)
        Me.pnlCheckboxes.Controls.Add(Me.lblCompatCheck)
        Me.pnlCheckboxes.Controls.Add(Me.chkOptSpec)
        Me.pnlCheckboxes.Controls.Add(Me.chkGMSheet)
        Me.pnlCheckboxes.Controls.Add(Me.chkNoDisads)
        Me.pnlCheckboxes.Controls.Add(Me.chkAltAttack)
        Me.pnlCheckboxes.Controls.Add(Me.chkParentModsToChildMods)
        Me.pnlCheckboxes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCheckboxes.Location = New System.Drawing.Point(0, 985)
        Me.pnlCheckboxes.Name = "pnlCheckboxes"
        Me.pnlCheckboxes.Size = New System.Drawing.Size(782, 148)
        Me.pnlCheckboxes.TabIndex = 83
        '
        'pnlAltAttacks
        '
        Me.pnlAltAttacks.Controls.Add(Me.Label5)
        Me.pnlAltAttacks.Controls.Add(Me.lstChildren)
        Me.pnlAltAttacks.Controls.Add(Me.lblNumAltAttacks)
        Me.pnlAltAttacks.Controls.Add(Me.Label4)
        Me.pnlAltAttacks.Controls.Add(Me.txtAltSlots)
        Me.pnlAltAttacks.Controls.Add(Me.Label3)
        Me.pnlAltAttacks.Location = New System.Drawing.Point(347, 6)
        Me.pnlAltAttacks.Name = "pnlAltAttacks"
        Me.pnlAltAttacks.Size = New System.Drawing.Size(463, 135)
        Me.pnlAltAttacks.TabIndex = 112
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(161, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 71
        Me.Label5.Text = "At full cost"
        '
        'lstChildren
        '
        Me.lstChildren.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstChildren.FormattingEnabled = True
        Me.lstChildren.IntegralHeight = False
        Me.lstChildren.Location = New System.Drawing.Point(107, 29)
        Me.lstChildren.Name = "lstChildren"
        Me.lstChildren.Size = New System.Drawing.Size(353, 44)
        Me.lstChildren.TabIndex = 70
        '
        'lblNumAltAttacks
        '
        Me.lblNumAltAttacks.Location = New System.Drawing.Point(4, 30)
        Me.lblNumAltAttacks.Name = "lblNumAltAttacks"
        Me.lblNumAltAttacks.Size = New System.Drawing.Size(97, 43)
        Me.lblNumAltAttacks.TabIndex = 69
        Me.lblNumAltAttacks.Text = "{0} current abilities"
        Me.lblNumAltAttacks.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Info
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label4.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label4.Location = New System.Drawing.Point(0, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(463, 59)
        Me.Label4.TabIndex = 68
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'txtAltSlots
        '
        Me.txtAltSlots.Location = New System.Drawing.Point(106, 3)
        Me.txtAltSlots.MaxLength = 2
        Me.txtAltSlots.Name = "txtAltSlots"
        Me.txtAltSlots.Size = New System.Drawing.Size(49, 20)
        Me.txtAltSlots.TabIndex = 26
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Active slots"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCompatCheck
        '
        Me.lblCompatCheck.AutoSize = True
        Me.lblCompatCheck.BackColor = System.Drawing.SystemColors.Info
        Me.lblCompatCheck.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblCompatCheck.Location = New System.Drawing.Point(103, 115)
        Me.lblCompatCheck.MaximumSize = New System.Drawing.Size(360, 0)
        Me.lblCompatCheck.Name = "lblCompatCheck"
        Me.lblCompatCheck.Size = New System.Drawing.Size(359, 26)
        Me.lblCompatCheck.TabIndex = 67
        Me.lblCompatCheck.Text = "The Alternative Abilities and Modifiers options are not compatible; only one may " & _
    "be used."
        '
        'chkOptSpec
        '
        Me.chkOptSpec.AutoSize = True
        Me.chkOptSpec.Location = New System.Drawing.Point(106, 3)
        Me.chkOptSpec.Name = "chkOptSpec"
        Me.chkOptSpec.Size = New System.Drawing.Size(111, 17)
        Me.chkOptSpec.TabIndex = 56
        Me.chkOptSpec.Text = "Optional Specialty"
        Me.chkOptSpec.UseVisualStyleBackColor = True
        '
        'chkGMSheet
        '
        Me.chkGMSheet.AutoSize = True
        Me.chkGMSheet.Location = New System.Drawing.Point(106, 26)
        Me.chkGMSheet.Name = "chkGMSheet"
        Me.chkGMSheet.Size = New System.Drawing.Size(127, 17)
        Me.chkGMSheet.TabIndex = 57
        Me.chkGMSheet.Text = "Include on GM Sheet"
        Me.chkGMSheet.UseVisualStyleBackColor = True
        '
        'chkNoDisads
        '
        Me.chkNoDisads.AutoSize = True
        Me.chkNoDisads.Location = New System.Drawing.Point(106, 49)
        Me.chkNoDisads.Name = "chkNoDisads"
        Me.chkNoDisads.Size = New System.Drawing.Size(218, 17)
        Me.chkNoDisads.TabIndex = 58
        Me.chkNoDisads.Text = "Do not count against Disadvantage Limit"
        Me.chkNoDisads.UseVisualStyleBackColor = True
        '
        'chkAltAttack
        '
        Me.chkAltAttack.AutoSize = True
        Me.chkAltAttack.Location = New System.Drawing.Point(106, 72)
        Me.chkAltAttack.Name = "chkAltAttack"
        Me.chkAltAttack.Size = New System.Drawing.Size(235, 17)
        Me.chkAltAttack.TabIndex = 59
        Me.chkAltAttack.Text = "This is the parent item for Alternative Abilities"
        Me.chkAltAttack.UseVisualStyleBackColor = True
        '
        'chkParentModsToChildMods
        '
        Me.chkParentModsToChildMods.AutoSize = True
        Me.chkParentModsToChildMods.Location = New System.Drawing.Point(106, 95)
        Me.chkParentModsToChildMods.Name = "chkParentModsToChildMods"
        Me.chkParentModsToChildMods.Size = New System.Drawing.Size(259, 17)
        Me.chkParentModsToChildMods.TabIndex = 66
        Me.chkParentModsToChildMods.Text = "This parent item applies its Modifiers to child items"
        Me.chkParentModsToChildMods.UseVisualStyleBackColor = True
        '
        'pnlWhere
        '
        Me.pnlWhere.Controls.Add(Me.txtWhereEdit)
        Me.pnlWhere.Controls.Add(Me.lblWhereEdit)
        Me.pnlWhere.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWhere.Location = New System.Drawing.Point(0, 957)
        Me.pnlWhere.Name = "pnlWhere"
        Me.pnlWhere.Size = New System.Drawing.Size(782, 28)
        Me.pnlWhere.TabIndex = 82
        '
        'txtWhereEdit
        '
        Me.txtWhereEdit.Location = New System.Drawing.Point(106, 3)
        Me.txtWhereEdit.Name = "txtWhereEdit"
        Me.txtWhereEdit.Size = New System.Drawing.Size(360, 20)
        Me.txtWhereEdit.TabIndex = 55
        '
        'lblWhereEdit
        '
        Me.lblWhereEdit.Location = New System.Drawing.Point(3, 6)
        Me.lblWhereEdit.Name = "lblWhereEdit"
        Me.lblWhereEdit.Size = New System.Drawing.Size(97, 13)
        Me.lblWhereEdit.TabIndex = 54
        Me.lblWhereEdit.Text = "Where It's Kept"
        Me.lblWhereEdit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlConditionalsList
        '
        Me.pnlConditionalsList.Controls.Add(Me.txtConditionals)
        Me.pnlConditionalsList.Controls.Add(Me.lblConditionals)
        Me.pnlConditionalsList.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlConditionalsList.Location = New System.Drawing.Point(0, 913)
        Me.pnlConditionalsList.Name = "pnlConditionalsList"
        Me.pnlConditionalsList.Size = New System.Drawing.Size(782, 44)
        Me.pnlConditionalsList.TabIndex = 89
        '
        'txtConditionals
        '
        Me.txtConditionals.Location = New System.Drawing.Point(106, 3)
        Me.txtConditionals.Multiline = True
        Me.txtConditionals.Name = "txtConditionals"
        Me.txtConditionals.ReadOnly = True
        Me.txtConditionals.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtConditionals.Size = New System.Drawing.Size(360, 36)
        Me.txtConditionals.TabIndex = 50
        Me.txtConditionals.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblConditionals
        '
        Me.lblConditionals.Location = New System.Drawing.Point(3, 6)
        Me.lblConditionals.Name = "lblConditionals"
        Me.lblConditionals.Size = New System.Drawing.Size(97, 33)
        Me.lblConditionals.TabIndex = 49
        Me.lblConditionals.Text = "Conditional Bonuses Received"
        Me.lblConditionals.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlBonusesList
        '
        Me.pnlBonusesList.Controls.Add(Me.txtBonuses)
        Me.pnlBonusesList.Controls.Add(Me.lblBonuses)
        Me.pnlBonusesList.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBonusesList.Location = New System.Drawing.Point(0, 869)
        Me.pnlBonusesList.Name = "pnlBonusesList"
        Me.pnlBonusesList.Size = New System.Drawing.Size(782, 44)
        Me.pnlBonusesList.TabIndex = 80
        '
        'txtBonuses
        '
        Me.txtBonuses.Location = New System.Drawing.Point(106, 3)
        Me.txtBonuses.Multiline = True
        Me.txtBonuses.Name = "txtBonuses"
        Me.txtBonuses.ReadOnly = True
        Me.txtBonuses.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBonuses.Size = New System.Drawing.Size(360, 36)
        Me.txtBonuses.TabIndex = 48
        Me.txtBonuses.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblBonuses
        '
        Me.lblBonuses.Location = New System.Drawing.Point(3, 6)
        Me.lblBonuses.Name = "lblBonuses"
        Me.lblBonuses.Size = New System.Drawing.Size(97, 33)
        Me.lblBonuses.TabIndex = 47
        Me.lblBonuses.Text = "Bonuses Received"
        Me.lblBonuses.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlConditionalBonusesGenerated
        '
        Me.pnlConditionalBonusesGenerated.Controls.Add(Me.txtGivesConditionals)
        Me.pnlConditionalBonusesGenerated.Controls.Add(Me.lblGivesConditionals)
        Me.pnlConditionalBonusesGenerated.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlConditionalBonusesGenerated.Location = New System.Drawing.Point(0, 825)
        Me.pnlConditionalBonusesGenerated.Name = "pnlConditionalBonusesGenerated"
        Me.pnlConditionalBonusesGenerated.Size = New System.Drawing.Size(782, 44)
        Me.pnlConditionalBonusesGenerated.TabIndex = 87
        '
        'txtGivesConditionals
        '
        Me.txtGivesConditionals.Location = New System.Drawing.Point(106, 3)
        Me.txtGivesConditionals.Multiline = True
        Me.txtGivesConditionals.Name = "txtGivesConditionals"
        Me.txtGivesConditionals.ReadOnly = True
        Me.txtGivesConditionals.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtGivesConditionals.Size = New System.Drawing.Size(360, 36)
        Me.txtGivesConditionals.TabIndex = 46
        Me.txtGivesConditionals.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblGivesConditionals
        '
        Me.lblGivesConditionals.Location = New System.Drawing.Point(3, 6)
        Me.lblGivesConditionals.Name = "lblGivesConditionals"
        Me.lblGivesConditionals.Size = New System.Drawing.Size(97, 33)
        Me.lblGivesConditionals.TabIndex = 45
        Me.lblGivesConditionals.Text = "Conditional Bonuses Gen."
        Me.lblGivesConditionals.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlConditional
        '
        Me.pnlConditional.Controls.Add(Me.txtConditionalsEdit)
        Me.pnlConditional.Controls.Add(Me.lblConditionalsEdit)
        Me.pnlConditional.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlConditional.Location = New System.Drawing.Point(0, 781)
        Me.pnlConditional.Name = "pnlConditional"
        Me.pnlConditional.Size = New System.Drawing.Size(782, 44)
        Me.pnlConditional.TabIndex = 79
        '
        'txtConditionalsEdit
        '
        Me.txtConditionalsEdit.Location = New System.Drawing.Point(106, 3)
        Me.txtConditionalsEdit.Multiline = True
        Me.txtConditionalsEdit.Name = "txtConditionalsEdit"
        Me.txtConditionalsEdit.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtConditionalsEdit.Size = New System.Drawing.Size(360, 36)
        Me.txtConditionalsEdit.TabIndex = 44
        Me.txtConditionalsEdit.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblConditionalsEdit
        '
        Me.lblConditionalsEdit.Location = New System.Drawing.Point(3, 6)
        Me.lblConditionalsEdit.Name = "lblConditionalsEdit"
        Me.lblConditionalsEdit.Size = New System.Drawing.Size(97, 33)
        Me.lblConditionalsEdit.TabIndex = 43
        Me.lblConditionalsEdit.Text = "Conditional"
        Me.lblConditionalsEdit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlBonusesGenerated
        '
        Me.pnlBonusesGenerated.Controls.Add(Me.txtGives)
        Me.pnlBonusesGenerated.Controls.Add(Me.lblGives)
        Me.pnlBonusesGenerated.Controls.Add(Me.btnTargets)
        Me.pnlBonusesGenerated.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBonusesGenerated.Location = New System.Drawing.Point(0, 737)
        Me.pnlBonusesGenerated.Name = "pnlBonusesGenerated"
        Me.pnlBonusesGenerated.Size = New System.Drawing.Size(782, 44)
        Me.pnlBonusesGenerated.TabIndex = 88
        '
        'txtGives
        '
        Me.txtGives.Location = New System.Drawing.Point(106, 3)
        Me.txtGives.Multiline = True
        Me.txtGives.Name = "txtGives"
        Me.txtGives.ReadOnly = True
        Me.txtGives.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtGives.Size = New System.Drawing.Size(360, 36)
        Me.txtGives.TabIndex = 42
        Me.txtGives.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblGives
        '
        Me.lblGives.Location = New System.Drawing.Point(3, 6)
        Me.lblGives.Name = "lblGives"
        Me.lblGives.Size = New System.Drawing.Size(97, 33)
        Me.lblGives.TabIndex = 41
        Me.lblGives.Text = "Bonuses Generated"
        Me.lblGives.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnTargets
        '
        Me.btnTargets.Image = My.Resources.Resources.alpha_16_checkbox_ticked
        Me.btnTargets.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTargets.Location = New System.Drawing.Point(473, 1)
        Me.btnTargets.Name = "btnTargets"
        Me.btnTargets.Size = New System.Drawing.Size(97, 23)
        Me.btnTargets.TabIndex = 68
        Me.btnTargets.Text = "Targets..."
        Me.btnTargets.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnTargets.UseVisualStyleBackColor = True
        '
        'pnlGives
        '
        Me.pnlGives.Controls.Add(Me.txtGivesEdit)
        Me.pnlGives.Controls.Add(Me.lblGivesEdit)
        Me.pnlGives.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGives.Location = New System.Drawing.Point(0, 693)
        Me.pnlGives.Name = "pnlGives"
        Me.pnlGives.Size = New System.Drawing.Size(782, 44)
        Me.pnlGives.TabIndex = 78
        '
        'txtGivesEdit
        '
        Me.txtGivesEdit.Location = New System.Drawing.Point(106, 3)
        Me.txtGivesEdit.Multiline = True
        Me.txtGivesEdit.Name = "txtGivesEdit"
        Me.txtGivesEdit.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtGivesEdit.Size = New System.Drawing.Size(360, 36)
        Me.txtGivesEdit.TabIndex = 40
        Me.txtGivesEdit.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblGivesEdit
        '
        Me.lblGivesEdit.Location = New System.Drawing.Point(3, 6)
        Me.lblGivesEdit.Name = "lblGivesEdit"
        Me.lblGivesEdit.Size = New System.Drawing.Size(97, 33)
        Me.lblGivesEdit.TabIndex = 39
        Me.lblGivesEdit.Text = "Gives"
        Me.lblGivesEdit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlCurrentTaboos
        '
        Me.pnlCurrentTaboos.Controls.Add(Me.txtTaboos)
        Me.pnlCurrentTaboos.Controls.Add(Me.lblTaboos)
        Me.pnlCurrentTaboos.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCurrentTaboos.Location = New System.Drawing.Point(0, 665)
        Me.pnlCurrentTaboos.Name = "pnlCurrentTaboos"
        Me.pnlCurrentTaboos.Size = New System.Drawing.Size(782, 28)
        Me.pnlCurrentTaboos.TabIndex = 86
        '
        'txtTaboos
        '
        Me.txtTaboos.Location = New System.Drawing.Point(106, 3)
        Me.txtTaboos.Name = "txtTaboos"
        Me.txtTaboos.ReadOnly = True
        Me.txtTaboos.Size = New System.Drawing.Size(360, 20)
        Me.txtTaboos.TabIndex = 38
        '
        'lblTaboos
        '
        Me.lblTaboos.Location = New System.Drawing.Point(3, 6)
        Me.lblTaboos.Name = "lblTaboos"
        Me.lblTaboos.Size = New System.Drawing.Size(97, 13)
        Me.lblTaboos.TabIndex = 37
        Me.lblTaboos.Text = "Current Taboos"
        Me.lblTaboos.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlTaboo
        '
        Me.pnlTaboo.Controls.Add(Me.txtTabooEdit)
        Me.pnlTaboo.Controls.Add(Me.lblTabooEdit)
        Me.pnlTaboo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTaboo.Location = New System.Drawing.Point(0, 637)
        Me.pnlTaboo.Name = "pnlTaboo"
        Me.pnlTaboo.Size = New System.Drawing.Size(782, 28)
        Me.pnlTaboo.TabIndex = 77
        '
        'txtTabooEdit
        '
        Me.txtTabooEdit.Location = New System.Drawing.Point(106, 3)
        Me.txtTabooEdit.Name = "txtTabooEdit"
        Me.txtTabooEdit.Size = New System.Drawing.Size(360, 20)
        Me.txtTabooEdit.TabIndex = 36
        '
        'lblTabooEdit
        '
        Me.lblTabooEdit.Location = New System.Drawing.Point(3, 6)
        Me.lblTabooEdit.Name = "lblTabooEdit"
        Me.lblTabooEdit.Size = New System.Drawing.Size(97, 13)
        Me.lblTabooEdit.TabIndex = 35
        Me.lblTabooEdit.Text = "Taboo"
        Me.lblTabooEdit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlStillNeeded
        '
        Me.pnlStillNeeded.Controls.Add(Me.txtNeeds)
        Me.pnlStillNeeded.Controls.Add(Me.lblNeeds)
        Me.pnlStillNeeded.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStillNeeded.Location = New System.Drawing.Point(0, 593)
        Me.pnlStillNeeded.Name = "pnlStillNeeded"
        Me.pnlStillNeeded.Size = New System.Drawing.Size(782, 44)
        Me.pnlStillNeeded.TabIndex = 87
        '
        'txtNeeds
        '
        Me.txtNeeds.Location = New System.Drawing.Point(106, 3)
        Me.txtNeeds.Multiline = True
        Me.txtNeeds.Name = "txtNeeds"
        Me.txtNeeds.ReadOnly = True
        Me.txtNeeds.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNeeds.Size = New System.Drawing.Size(360, 36)
        Me.txtNeeds.TabIndex = 34
        Me.txtNeeds.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblNeeds
        '
        Me.lblNeeds.Location = New System.Drawing.Point(3, 6)
        Me.lblNeeds.Name = "lblNeeds"
        Me.lblNeeds.Size = New System.Drawing.Size(97, 33)
        Me.lblNeeds.TabIndex = 33
        Me.lblNeeds.Text = "Still Needed"
        Me.lblNeeds.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlNeeds
        '
        Me.pnlNeeds.Controls.Add(Me.txtNeedsEdit)
        Me.pnlNeeds.Controls.Add(Me.lblNeedsEdit)
        Me.pnlNeeds.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNeeds.Location = New System.Drawing.Point(0, 549)
        Me.pnlNeeds.Name = "pnlNeeds"
        Me.pnlNeeds.Size = New System.Drawing.Size(782, 44)
        Me.pnlNeeds.TabIndex = 76
        '
        'txtNeedsEdit
        '
        Me.txtNeedsEdit.Location = New System.Drawing.Point(106, 3)
        Me.txtNeedsEdit.Multiline = True
        Me.txtNeedsEdit.Name = "txtNeedsEdit"
        Me.txtNeedsEdit.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNeedsEdit.Size = New System.Drawing.Size(360, 36)
        Me.txtNeedsEdit.TabIndex = 32
        Me.txtNeedsEdit.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblNeedsEdit
        '
        Me.lblNeedsEdit.Location = New System.Drawing.Point(3, 6)
        Me.lblNeedsEdit.Name = "lblNeedsEdit"
        Me.lblNeedsEdit.Size = New System.Drawing.Size(97, 33)
        Me.lblNeedsEdit.TabIndex = 31
        Me.lblNeedsEdit.Text = "Needs"
        Me.lblNeedsEdit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlDefaultedFrom
        '
        Me.pnlDefaultedFrom.Controls.Add(Me.txtDefaultedFrom)
        Me.pnlDefaultedFrom.Controls.Add(Me.lblDefaultedFrom)
        Me.pnlDefaultedFrom.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDefaultedFrom.Location = New System.Drawing.Point(0, 521)
        Me.pnlDefaultedFrom.Name = "pnlDefaultedFrom"
        Me.pnlDefaultedFrom.Size = New System.Drawing.Size(782, 28)
        Me.pnlDefaultedFrom.TabIndex = 85
        '
        'txtDefaultedFrom
        '
        Me.txtDefaultedFrom.Location = New System.Drawing.Point(106, 3)
        Me.txtDefaultedFrom.Name = "txtDefaultedFrom"
        Me.txtDefaultedFrom.ReadOnly = True
        Me.txtDefaultedFrom.Size = New System.Drawing.Size(360, 20)
        Me.txtDefaultedFrom.TabIndex = 30
        '
        'lblDefaultedFrom
        '
        Me.lblDefaultedFrom.Location = New System.Drawing.Point(3, 6)
        Me.lblDefaultedFrom.Name = "lblDefaultedFrom"
        Me.lblDefaultedFrom.Size = New System.Drawing.Size(97, 13)
        Me.lblDefaultedFrom.TabIndex = 29
        Me.lblDefaultedFrom.Text = "Defaulted From"
        Me.lblDefaultedFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlDefault
        '
        Me.pnlDefault.Controls.Add(Me.txtDefaultEdit)
        Me.pnlDefault.Controls.Add(Me.lblDefaultEdit)
        Me.pnlDefault.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDefault.Location = New System.Drawing.Point(0, 493)
        Me.pnlDefault.Name = "pnlDefault"
        Me.pnlDefault.Size = New System.Drawing.Size(782, 28)
        Me.pnlDefault.TabIndex = 75
        '
        'txtDefaultEdit
        '
        Me.txtDefaultEdit.Location = New System.Drawing.Point(106, 3)
        Me.txtDefaultEdit.Name = "txtDefaultEdit"
        Me.txtDefaultEdit.Size = New System.Drawing.Size(360, 20)
        Me.txtDefaultEdit.TabIndex = 28
        '
        'lblDefaultEdit
        '
        Me.lblDefaultEdit.Location = New System.Drawing.Point(3, 6)
        Me.lblDefaultEdit.Name = "lblDefaultEdit"
        Me.lblDefaultEdit.Size = New System.Drawing.Size(97, 13)
        Me.lblDefaultEdit.TabIndex = 27
        Me.lblDefaultEdit.Text = "Default"
        Me.lblDefaultEdit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlNotes
        '
        Me.pnlNotes.Controls.Add(Me.txtNotes)
        Me.pnlNotes.Controls.Add(Me.lblNotes)
        Me.pnlNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNotes.Location = New System.Drawing.Point(0, 449)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(782, 44)
        Me.pnlNotes.TabIndex = 74
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(106, 3)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(360, 36)
        Me.txtNotes.TabIndex = 26
        Me.txtNotes.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(3, 6)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(97, 33)
        Me.lblNotes.TabIndex = 25
        Me.lblNotes.Text = "VTT Notes"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlPage
        '
        Me.pnlPage.Controls.Add(Me.txtPage)
        Me.pnlPage.Controls.Add(Me.lblPage)
        Me.pnlPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPage.Location = New System.Drawing.Point(0, 421)
        Me.pnlPage.Name = "pnlPage"
        Me.pnlPage.Size = New System.Drawing.Size(782, 28)
        Me.pnlPage.TabIndex = 73
        '
        'txtPage
        '
        Me.txtPage.Location = New System.Drawing.Point(106, 3)
        Me.txtPage.Name = "txtPage"
        Me.txtPage.Size = New System.Drawing.Size(360, 20)
        Me.txtPage.TabIndex = 24
        '
        'lblPage
        '
        Me.lblPage.Location = New System.Drawing.Point(3, 6)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(97, 13)
        Me.lblPage.TabIndex = 23
        Me.lblPage.Text = "Page"
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlDescription
        '
        Me.pnlDescription.Controls.Add(Me.rtfDescription)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 302)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(782, 119)
        Me.pnlDescription.TabIndex = 72
        '
        'rtfDescription
        '
        Me.rtfDescription.Location = New System.Drawing.Point(106, 6)
        Me.rtfDescription.Name = "rtfDescription"
        Me.rtfDescription.RTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 Microsoft San" & _
    "s Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rtfDescription.ShowToolbar = True
        Me.rtfDescription.Size = New System.Drawing.Size(360, 107)
        Me.rtfDescription.TabIndex = 25
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(3, 6)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(97, 33)
        Me.lblDescription.TabIndex = 21
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlUserNotes
        '
        Me.pnlUserNotes.Controls.Add(Me.rtfUserNotes)
        Me.pnlUserNotes.Controls.Add(Me.lblUserNotes)
        Me.pnlUserNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUserNotes.Location = New System.Drawing.Point(0, 184)
        Me.pnlUserNotes.Name = "pnlUserNotes"
        Me.pnlUserNotes.Size = New System.Drawing.Size(782, 118)
        Me.pnlUserNotes.TabIndex = 71
        '
        'rtfUserNotes
        '
        Me.rtfUserNotes.Location = New System.Drawing.Point(106, 6)
        Me.rtfUserNotes.Name = "rtfUserNotes"
        Me.rtfUserNotes.RTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 Microsoft San" & _
    "s Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rtfUserNotes.ShowToolbar = True
        Me.rtfUserNotes.Size = New System.Drawing.Size(360, 107)
        Me.rtfUserNotes.TabIndex = 26
        '
        'lblUserNotes
        '
        Me.lblUserNotes.Location = New System.Drawing.Point(3, 6)
        Me.lblUserNotes.Name = "lblUserNotes"
        Me.lblUserNotes.Size = New System.Drawing.Size(97, 33)
        Me.lblUserNotes.TabIndex = 19
        Me.lblUserNotes.Text = "User Notes"
        Me.lblUserNotes.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlFamiliarities
        '
        Me.pnlFamiliarities.Controls.Add(Me.txtFamiliarities)
        Me.pnlFamiliarities.Controls.Add(Me.lblFamiliarities)
        Me.pnlFamiliarities.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFamiliarities.Location = New System.Drawing.Point(0, 156)
        Me.pnlFamiliarities.Name = "pnlFamiliarities"
        Me.pnlFamiliarities.Size = New System.Drawing.Size(782, 28)
        Me.pnlFamiliarities.TabIndex = 70
        '
        'txtFamiliarities
        '
        Me.txtFamiliarities.Location = New System.Drawing.Point(106, 3)
        Me.txtFamiliarities.Name = "txtFamiliarities"
        Me.txtFamiliarities.Size = New System.Drawing.Size(360, 20)
        Me.txtFamiliarities.TabIndex = 18
        '
        'lblFamiliarities
        '
        Me.lblFamiliarities.Location = New System.Drawing.Point(3, 6)
        Me.lblFamiliarities.Name = "lblFamiliarities"
        Me.lblFamiliarities.Size = New System.Drawing.Size(97, 13)
        Me.lblFamiliarities.TabIndex = 17
        Me.lblFamiliarities.Text = "Familiarities"
        Me.lblFamiliarities.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlModifiers
        '
        Me.pnlModifiers.Controls.Add(Me.AppliedMods)
        Me.pnlModifiers.Controls.Add(Me.txtMods)
        Me.pnlModifiers.Controls.Add(Me.lblMods)
        Me.pnlModifiers.Controls.Add(Me.btnModifiers)
        Me.pnlModifiers.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlModifiers.Location = New System.Drawing.Point(0, 112)
        Me.pnlModifiers.Name = "pnlModifiers"
        Me.pnlModifiers.Size = New System.Drawing.Size(782, 44)
        Me.pnlModifiers.TabIndex = 81
        '
        'AppliedMods
        '
        Me.AppliedMods.AllowInColumnEdits = False
        Me.AppliedMods.BorderWidth = 2
        Me.AppliedMods.FixHeightToContents = True
        Me.AppliedMods.Location = New System.Drawing.Point(608, 6)
        Me.AppliedMods.Name = "AppliedMods"
        Me.AppliedMods.NoHeader = False
        Me.AppliedMods.NoSubheads = False
        Me.AppliedMods.Owner = Nothing
        Me.AppliedMods.ShowCaption = True
        Me.AppliedMods.Size = New System.Drawing.Size(442, 38)
        Me.AppliedMods.SubduedTitle = True
        Me.AppliedMods.TabIndex = 114
        Me.AppliedMods.Title = ""
        '
        'txtMods
        '
        Me.txtMods.Location = New System.Drawing.Point(106, 3)
        Me.txtMods.Multiline = True
        Me.txtMods.Name = "txtMods"
        Me.txtMods.ReadOnly = True
        Me.txtMods.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMods.Size = New System.Drawing.Size(360, 36)
        Me.txtMods.TabIndex = 52
        Me.txtMods.Text = "This is some sample text that I'm writing just to get an idea of how much room I " & _
    "need to show two lines at a time in the display area."
        '
        'lblMods
        '
        Me.lblMods.Location = New System.Drawing.Point(3, 6)
        Me.lblMods.Name = "lblMods"
        Me.lblMods.Size = New System.Drawing.Size(97, 33)
        Me.lblMods.TabIndex = 51
        Me.lblMods.Text = "Current Modifiers Applied"
        Me.lblMods.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnModifiers
        '
        Me.btnModifiers.Image = My.Resources.Resources.alpha_16_tools
        Me.btnModifiers.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnModifiers.Location = New System.Drawing.Point(473, 1)
        Me.btnModifiers.Name = "btnModifiers"
        Me.btnModifiers.Size = New System.Drawing.Size(97, 23)
        Me.btnModifiers.TabIndex = 53
        Me.btnModifiers.Text = "Modifiers..."
        Me.btnModifiers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnModifiers.UseVisualStyleBackColor = True
        '
        'pnlAttributeDisplay
        '
        Me.pnlAttributeDisplay.Controls.Add(Me.txtMainWin)
        Me.pnlAttributeDisplay.Controls.Add(Me.lblMainWin)
        Me.pnlAttributeDisplay.Controls.Add(Me.chkDisplayAdditional)
        Me.pnlAttributeDisplay.Controls.Add(Me.chkMainWin)
        Me.pnlAttributeDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAttributeDisplay.Location = New System.Drawing.Point(0, 84)
        Me.pnlAttributeDisplay.Name = "pnlAttributeDisplay"
        Me.pnlAttributeDisplay.Size = New System.Drawing.Size(782, 28)
        Me.pnlAttributeDisplay.TabIndex = 117
        '
        'txtMainWin
        '
        Me.txtMainWin.Location = New System.Drawing.Point(318, 4)
        Me.txtMainWin.Name = "txtMainWin"
        Me.txtMainWin.Size = New System.Drawing.Size(41, 20)
        Me.txtMainWin.TabIndex = 2
        '
        'lblMainWin
        '
        Me.lblMainWin.AutoSize = True
        Me.lblMainWin.Location = New System.Drawing.Point(279, 7)
        Me.lblMainWin.Name = "lblMainWin"
        Me.lblMainWin.Size = New System.Drawing.Size(33, 13)
        Me.lblMainWin.TabIndex = 1
        Me.lblMainWin.Text = "Index"
        '
        'chkDisplayAdditional
        '
        Me.chkDisplayAdditional.AutoSize = True
        Me.chkDisplayAdditional.Location = New System.Drawing.Point(425, 6)
        Me.chkDisplayAdditional.Name = "chkDisplayAdditional"
        Me.chkDisplayAdditional.Size = New System.Drawing.Size(180, 17)
        Me.chkDisplayAdditional.TabIndex = 3
        Me.chkDisplayAdditional.Text = "Display in additional attribute lists"
        Me.chkDisplayAdditional.UseVisualStyleBackColor = True
        '
        'chkMainWin
        '
        Me.chkMainWin.AutoSize = True
        Me.chkMainWin.Location = New System.Drawing.Point(106, 6)
        Me.chkMainWin.Name = "chkMainWin"
        Me.chkMainWin.Size = New System.Drawing.Size(157, 17)
        Me.chkMainWin.TabIndex = 0
        Me.chkMainWin.Text = "Display in main attribute lists"
        Me.chkMainWin.UseVisualStyleBackColor = True
        '
        'pnlNameCostTL
        '
        Me.pnlNameCostTL.Controls.Add(Me.lblLevelName)
        Me.pnlNameCostTL.Controls.Add(Me.Label1)
        Me.pnlNameCostTL.Controls.Add(Me.txtLevel)
        Me.pnlNameCostTL.Controls.Add(Me.btnSave)
        Me.pnlNameCostTL.Controls.Add(Me.lblLevel)
        Me.pnlNameCostTL.Controls.Add(Me.txtPoints)
        Me.pnlNameCostTL.Controls.Add(Me.lblTL)
        Me.pnlNameCostTL.Controls.Add(Me.txtTL)
        Me.pnlNameCostTL.Controls.Add(Me.Label2)
        Me.pnlNameCostTL.Controls.Add(Me.txtNameExt)
        Me.pnlNameCostTL.Controls.Add(Me.lblPoints)
        Me.pnlNameCostTL.Controls.Add(Me.btnUpDown)
        Me.pnlNameCostTL.Controls.Add(Me.txtName)
        Me.pnlNameCostTL.Controls.Add(Me.txtCount)
        Me.pnlNameCostTL.Controls.Add(Me.lblCost)
        Me.pnlNameCostTL.Controls.Add(Me.txtCost)
        Me.pnlNameCostTL.Controls.Add(Me.txtWeight)
        Me.pnlNameCostTL.Controls.Add(Me.lblCount)
        Me.pnlNameCostTL.Controls.Add(Me.lblWeight)
        Me.pnlNameCostTL.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNameCostTL.Location = New System.Drawing.Point(0, 0)
        Me.pnlNameCostTL.Name = "pnlNameCostTL"
        Me.pnlNameCostTL.Size = New System.Drawing.Size(782, 84)
        Me.pnlNameCostTL.TabIndex = 69
        '
        'lblLevelName
        '
        Me.lblLevelName.Location = New System.Drawing.Point(210, 59)
        Me.lblLevelName.Name = "lblLevelName"
        Me.lblLevelName.Size = New System.Drawing.Size(149, 17)
        Me.lblLevelName.TabIndex = 68
        Me.lblLevelName.Text = "lvl"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(106, 56)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(41, 20)
        Me.txtLevel.TabIndex = 7
        '
        'btnSave
        '
        Me.btnSave.Image = My.Resources.Resources.alpha_16_save
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(473, 2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(97, 23)
        Me.btnSave.TabIndex = 67
        Me.btnSave.Text = "Save to File..."
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblLevel
        '
        Me.lblLevel.Location = New System.Drawing.Point(3, 59)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(97, 13)
        Me.lblLevel.TabIndex = 6
        Me.lblLevel.Text = "Level"
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPoints
        '
        Me.txtPoints.Location = New System.Drawing.Point(425, 56)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(41, 20)
        Me.txtPoints.TabIndex = 16
        Me.txtPoints.Text = "-99"
        '
        'lblTL
        '
        Me.lblTL.Location = New System.Drawing.Point(365, 33)
        Me.lblTL.Name = "lblTL"
        Me.lblTL.Size = New System.Drawing.Size(54, 13)
        Me.lblTL.TabIndex = 4
        Me.lblTL.Text = "TL"
        Me.lblTL.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTL
        '
        Me.txtTL.Location = New System.Drawing.Point(425, 30)
        Me.txtTL.Name = "txtTL"
        Me.txtTL.Size = New System.Drawing.Size(41, 20)
        Me.txtTL.TabIndex = 5
        Me.txtTL.Text = "7+2^"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Name Extension"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtNameExt
        '
        Me.txtNameExt.Location = New System.Drawing.Point(106, 30)
        Me.txtNameExt.Name = "txtNameExt"
        Me.txtNameExt.Size = New System.Drawing.Size(253, 20)
        Me.txtNameExt.TabIndex = 3
        '
        'lblPoints
        '
        Me.lblPoints.Location = New System.Drawing.Point(365, 59)
        Me.lblPoints.Name = "lblPoints"
        Me.lblPoints.Size = New System.Drawing.Size(54, 13)
        Me.lblPoints.TabIndex = 15
        Me.lblPoints.Text = "Points"
        Me.lblPoints.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnUpDown
        '
        Me.btnUpDown.AutoSize = True
        Me.btnUpDown.ButtonDecrementEnabled = True
        Me.btnUpDown.ButtonDisplayOrder = GCA5.usrIncDecButtons.OrderButtons.DecInc
        Me.btnUpDown.ButtonIncrementEnabled = True
        Me.btnUpDown.Location = New System.Drawing.Point(153, 54)
        Me.btnUpDown.Name = "btnUpDown"
        Me.btnUpDown.Size = New System.Drawing.Size(51, 26)
        Me.btnUpDown.TabIndex = 8
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(106, 4)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(360, 20)
        Me.txtName.TabIndex = 1
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(695, 4)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(44, 20)
        Me.txtCount.TabIndex = 10
        Me.txtCount.Text = "999"
        Me.txtCount.Visible = False
        '
        'lblCost
        '
        Me.lblCost.Location = New System.Drawing.Point(629, 33)
        Me.lblCost.Name = "lblCost"
        Me.lblCost.Size = New System.Drawing.Size(49, 13)
        Me.lblCost.TabIndex = 11
        Me.lblCost.Text = "Cost"
        Me.lblCost.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCost.Visible = False
        '
        'txtCost
        '
        Me.txtCost.Location = New System.Drawing.Point(684, 30)
        Me.txtCost.Name = "txtCost"
        Me.txtCost.ReadOnly = True
        Me.txtCost.Size = New System.Drawing.Size(55, 20)
        Me.txtCost.TabIndex = 12
        Me.txtCost.Text = "9,999"
        Me.txtCost.Visible = False
        '
        'txtWeight
        '
        Me.txtWeight.Location = New System.Drawing.Point(684, 56)
        Me.txtWeight.Name = "txtWeight"
        Me.txtWeight.ReadOnly = True
        Me.txtWeight.Size = New System.Drawing.Size(55, 20)
        Me.txtWeight.TabIndex = 14
        Me.txtWeight.Text = "9,999"
        Me.txtWeight.Visible = False
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(592, 7)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(97, 13)
        Me.lblCount.TabIndex = 9
        Me.lblCount.Text = "Quantity"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCount.Visible = False
        '
        'lblWeight
        '
        Me.lblWeight.Location = New System.Drawing.Point(630, 59)
        Me.lblWeight.Name = "lblWeight"
        Me.lblWeight.Size = New System.Drawing.Size(48, 13)
        Me.lblWeight.TabIndex = 13
        Me.lblWeight.Text = "Weight"
        Me.lblWeight.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblWeight.Visible = False
        '
        'Errors
        '
        Me.Errors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Errors.Location = New System.Drawing.Point(0, 763)
        Me.Errors.Name = "Errors"
        Me.Errors.Size = New System.Drawing.Size(799, 53)
        Me.Errors.TabIndex = 110
        Me.Errors.Visible = False
        '
        'usrSimpleEditArea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlEditArea)
        Me.Controls.Add(Me.Errors)
        Me.Name = "usrSimpleEditArea"
        Me.Size = New System.Drawing.Size(799, 816)
        Me.pnlEditArea.ResumeLayout(False)
        Me.pnlEditArea.PerformLayout()
        Me.pnlUses.ResumeLayout(False)
        Me.pnlBonusBuilder.ResumeLayout(False)
        Me.pnlBonusBuilder.PerformLayout()
        Me.pnlBBbottom.ResumeLayout(False)
        Me.pnlBBtop.ResumeLayout(False)
        Me.pnlBBtop.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlEditModes.ResumeLayout(False)
        Me.pnlArmorCurrent.ResumeLayout(False)
        Me.pnlArmorCurrent.PerformLayout()
        Me.pnlArmor.ResumeLayout(False)
        Me.pnlArmor.PerformLayout()
        Me.pnlLinks.ResumeLayout(False)
        Me.pnlLinks.PerformLayout()
        Me.pnlDamageBasedOn.ResumeLayout(False)
        Me.pnlDamageBasedOn.PerformLayout()
        Me.pnlCheckboxes.ResumeLayout(False)
        Me.pnlCheckboxes.PerformLayout()
        Me.pnlAltAttacks.ResumeLayout(False)
        Me.pnlAltAttacks.PerformLayout()
        Me.pnlWhere.ResumeLayout(False)
        Me.pnlWhere.PerformLayout()
        Me.pnlConditionalsList.ResumeLayout(False)
        Me.pnlConditionalsList.PerformLayout()
        Me.pnlBonusesList.ResumeLayout(False)
        Me.pnlBonusesList.PerformLayout()
        Me.pnlConditionalBonusesGenerated.ResumeLayout(False)
        Me.pnlConditionalBonusesGenerated.PerformLayout()
        Me.pnlConditional.ResumeLayout(False)
        Me.pnlConditional.PerformLayout()
        Me.pnlBonusesGenerated.ResumeLayout(False)
        Me.pnlBonusesGenerated.PerformLayout()
        Me.pnlGives.ResumeLayout(False)
        Me.pnlGives.PerformLayout()
        Me.pnlCurrentTaboos.ResumeLayout(False)
        Me.pnlCurrentTaboos.PerformLayout()
        Me.pnlTaboo.ResumeLayout(False)
        Me.pnlTaboo.PerformLayout()
        Me.pnlStillNeeded.ResumeLayout(False)
        Me.pnlStillNeeded.PerformLayout()
        Me.pnlNeeds.ResumeLayout(False)
        Me.pnlNeeds.PerformLayout()
        Me.pnlDefaultedFrom.ResumeLayout(False)
        Me.pnlDefaultedFrom.PerformLayout()
        Me.pnlDefault.ResumeLayout(False)
        Me.pnlDefault.PerformLayout()
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlNotes.PerformLayout()
        Me.pnlPage.ResumeLayout(False)
        Me.pnlPage.PerformLayout()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlUserNotes.ResumeLayout(False)
        Me.pnlFamiliarities.ResumeLayout(False)
        Me.pnlFamiliarities.PerformLayout()
        Me.pnlModifiers.ResumeLayout(False)
        Me.pnlModifiers.PerformLayout()
        Me.pnlAttributeDisplay.ResumeLayout(False)
        Me.pnlAttributeDisplay.PerformLayout()
        Me.pnlNameCostTL.ResumeLayout(False)
        Me.pnlNameCostTL.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
