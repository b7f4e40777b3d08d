Partial Class frmProtection
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProtection))
        Me.pnlDisplay = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.toolbitReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitCoy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitResetLocations = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlContainer = New System.Windows.Forms.Panel()
        Me.tabArmor = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.splitArmor = New System.Windows.Forms.SplitContainer()
        Me.pnlArmorPane = New System.Windows.Forms.Panel()
        Me.grpArmor = New System.Windows.Forms.GroupBox()
        Me.pnlArmorList = New System.Windows.Forms.Panel()
        Me.lstArmor = New System.Windows.Forms.ListBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnLayers = New System.Windows.Forms.Button()
        Me.btnCheckAll = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblOverlappingFortify = New MiserWarningLabel()
        Me.pnlShieldsPane = New System.Windows.Forms.Panel()
        Me.grpShields = New System.Windows.Forms.GroupBox()
        Me.pnlActiveShields = New System.Windows.Forms.Panel()
        Me.lblActiveShield = New System.Windows.Forms.Label()
        Me.cmbActiveShieldArc = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblOverlapWarning = New MiserWarningLabel()
        Me.pnlCheckbox = New System.Windows.Forms.Panel()
        Me.blockExplainerChecks = New MiserOptionsBlock()
        Me.MiserWarningLabel5 = New MiserWarningLabel()
        Me.chkExplainerChecks = New System.Windows.Forms.CheckBox()
        Me.lblNoAutocalc = New MiserAutoHeightLabel()
        Me.chkAutoCalc = New System.Windows.Forms.CheckBox()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lstOtherSources = New System.Windows.Forms.ListBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtDBBonus = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDRBonus = New System.Windows.Forms.TextBox()
        Me.txtOtherDB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOtherDR = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbBlock = New System.Windows.Forms.ComboBox()
        Me.cmbParry = New System.Windows.Forms.ComboBox()
        Me.txtBlockBonus = New System.Windows.Forms.TextBox()
        Me.txtParryBonus = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.C1DockingTabPage4 = New C1.Win.C1Command.C1DockingTabPage()
        Me.pnlLocations = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnImageBrowse = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtBodyDescription = New System.Windows.Forms.TextBox()
        Me.btnResetLocations = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnImportFrom = New System.Windows.Forms.Button()
        Me.cmbBodyImages = New System.Windows.Forms.ComboBox()
        Me.flexgrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmbBodyTypes = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.C1DockingTabPage3 = New C1.Win.C1Command.C1DockingTabPage()
        Me.pnlHitTable = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.flexHitTable = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.flexHitNotes = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblBodyType = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtHitTableDescription = New System.Windows.Forms.TextBox()
        Me.btnSaveHitTable = New System.Windows.Forms.Button()
        Me.btnCopyHitTable = New System.Windows.Forms.Button()
        Me.btnResetHitTable = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmbHitTables = New System.Windows.Forms.ComboBox()
        Me.blockHitTableExplainer = New MiserOptionsBlock()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkHitLocationsExplainer = New System.Windows.Forms.CheckBox()
        Me.chkFitImage = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cmbLoadOuts = New System.Windows.Forms.ComboBox()
        Me.pnlLoadOuts = New System.Windows.Forms.Panel()
        Me.txtCharacterLoadout = New System.Windows.Forms.TextBox()
        Me.pnlWindow = New System.Windows.Forms.Panel()
        Me.splitPaperdoll = New System.Windows.Forms.SplitContainer()
        Me.pnlScale = New System.Windows.Forms.Panel()
        Me.blockExplainer = New MiserOptionsBlock()
        Me.MiserWarningLabel1 = New MiserWarningLabel()
        Me.MiserWarningLabel3 = New MiserWarningLabel()
        Me.MiserWarningLabel4 = New MiserWarningLabel()
        Me.MiserWarningLabel6 = New MiserWarningLabel()
        Me.chkExplainer = New System.Windows.Forms.CheckBox()
        Me.lstLayers = New System.Windows.Forms.ListBox()
        Me.pnlLayersButtons = New System.Windows.Forms.Panel()
        Me.btnNoPlusses = New System.Windows.Forms.Button()
        Me.btnOrientation = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlContainer.SuspendLayout()
        CType(Me.tabArmor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabArmor.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.splitArmor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitArmor.Panel1.SuspendLayout()
        Me.splitArmor.Panel2.SuspendLayout()
        Me.splitArmor.SuspendLayout()
        Me.pnlArmorPane.SuspendLayout()
        Me.grpArmor.SuspendLayout()
        Me.pnlArmorList.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlShieldsPane.SuspendLayout()
        Me.grpShields.SuspendLayout()
        Me.pnlActiveShields.SuspendLayout()
        Me.pnlCheckbox.SuspendLayout()
        Me.blockExplainerChecks.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.pnlGeneral.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.C1DockingTabPage4.SuspendLayout()
        Me.pnlLocations.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.flexgrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage3.SuspendLayout()
        Me.pnlHitTable.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.flexHitTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexHitNotes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.blockHitTableExplainer.SuspendLayout()
        Me.pnlLoadOuts.SuspendLayout()
        Me.pnlWindow.SuspendLayout()
        CType(Me.splitPaperdoll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitPaperdoll.Panel1.SuspendLayout()
        Me.splitPaperdoll.Panel2.SuspendLayout()
        Me.splitPaperdoll.SuspendLayout()
        Me.pnlScale.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.pnlLayersButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDisplay
        '
        Me.pnlDisplay.BackColor = System.Drawing.SystemColors.Window
        Me.pnlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDisplay.ContextMenuStrip = Me.ContextMenuStrip1
        Me.pnlDisplay.Location = New System.Drawing.Point(0, 0)
        Me.pnlDisplay.Name = "pnlDisplay"
        Me.pnlDisplay.Size = New System.Drawing.Size(315, 419)
        Me.pnlDisplay.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitReset, Me.toolbitCoy, Me.ToolStripSeparator1, Me.toolbitSave, Me.ToolStripSeparator2, Me.toolbitResetLocations})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(324, 104)
        '
        'toolbitReset
        '
        Me.toolbitReset.Name = "toolbitReset"
        Me.toolbitReset.Size = New System.Drawing.Size(323, 22)
        Me.toolbitReset.Text = "Reset Body Part Values to Defaults"
        '
        'toolbitCoy
        '
        Me.toolbitCoy.Name = "toolbitCoy"
        Me.toolbitCoy.Size = New System.Drawing.Size(323, 22)
        Me.toolbitCoy.Text = "Copy Body Part Values from Another Loadout..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(320, 6)
        '
        'toolbitSave
        '
        Me.toolbitSave.Name = "toolbitSave"
        Me.toolbitSave.Size = New System.Drawing.Size(323, 22)
        Me.toolbitSave.Text = "Save Body Information to Your Book..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(320, 6)
        '
        'toolbitResetLocations
        '
        Me.toolbitResetLocations.Name = "toolbitResetLocations"
        Me.toolbitResetLocations.Size = New System.Drawing.Size(323, 22)
        Me.toolbitResetLocations.Text = "Reposition All Displayed Boxes to (0,0)"
        '
        'pnlContainer
        '
        Me.pnlContainer.AutoScroll = True
        Me.pnlContainer.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlContainer.Controls.Add(Me.pnlDisplay)
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainer.Location = New System.Drawing.Point(0, 180)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(411, 182)
        Me.pnlContainer.TabIndex = 1
        '
        'tabArmor
        '
        Me.tabArmor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tabArmor.Controls.Add(Me.C1DockingTabPage2)
        Me.tabArmor.Controls.Add(Me.C1DockingTabPage1)
        Me.tabArmor.Controls.Add(Me.C1DockingTabPage4)
        Me.tabArmor.Controls.Add(Me.C1DockingTabPage3)
        Me.tabArmor.Location = New System.Drawing.Point(3, 64)
        Me.tabArmor.Name = "tabArmor"
        Me.tabArmor.ShowTabList = True
        Me.tabArmor.ShowToolTips = True
        Me.tabArmor.Size = New System.Drawing.Size(377, 395)
        Me.tabArmor.TabIndex = 2
        Me.tabArmor.TabsCanFocus = False
        Me.tabArmor.TabsSpacing = 5
        Me.tabArmor.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.tabArmor.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.splitArmor)
        Me.C1DockingTabPage2.Controls.Add(Me.pnlCheckbox)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(375, 370)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "Armor && Shields"
        '
        'splitArmor
        '
        Me.splitArmor.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitArmor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitArmor.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitArmor.Location = New System.Drawing.Point(3, 3)
        Me.splitArmor.Name = "splitArmor"
        Me.splitArmor.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitArmor.Panel1
        '
        Me.splitArmor.Panel1.Controls.Add(Me.pnlArmorPane)
        Me.splitArmor.Panel1MinSize = 0
        '
        'splitArmor.Panel2
        '
        Me.splitArmor.Panel2.Controls.Add(Me.pnlShieldsPane)
        Me.splitArmor.Panel2MinSize = 90
        Me.splitArmor.Size = New System.Drawing.Size(369, 231)
        Me.splitArmor.SplitterDistance = 137
        Me.splitArmor.TabIndex = 0
        '
        'pnlArmorPane
        '
        Me.pnlArmorPane.BackColor = System.Drawing.SystemColors.Window
        Me.pnlArmorPane.Controls.Add(Me.grpArmor)
        Me.pnlArmorPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlArmorPane.Location = New System.Drawing.Point(0, 0)
        Me.pnlArmorPane.Name = "pnlArmorPane"
        Me.pnlArmorPane.Size = New System.Drawing.Size(369, 137)
        Me.pnlArmorPane.TabIndex = 14
        '
        'grpArmor
        '
        Me.grpArmor.Controls.Add(Me.pnlArmorList)
        Me.grpArmor.Controls.Add(Me.pnlButtons)
        Me.grpArmor.Controls.Add(Me.Label11)
        Me.grpArmor.Controls.Add(Me.lblOverlappingFortify)
        Me.grpArmor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpArmor.Location = New System.Drawing.Point(0, 0)
        Me.grpArmor.Name = "grpArmor"
        Me.grpArmor.Size = New System.Drawing.Size(369, 137)
        Me.grpArmor.TabIndex = 13
        Me.grpArmor.TabStop = False
        Me.grpArmor.Text = "Apply Armor"
        '
        'pnlArmorList
        '
        Me.pnlArmorList.Controls.Add(Me.lstArmor)
        Me.pnlArmorList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlArmorList.Location = New System.Drawing.Point(3, 51)
        Me.pnlArmorList.Name = "pnlArmorList"
        Me.pnlArmorList.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlArmorList.Size = New System.Drawing.Size(363, 37)
        Me.pnlArmorList.TabIndex = 17
        '
        'lstArmor
        '
        Me.lstArmor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstArmor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstArmor.IntegralHeight = False
        Me.lstArmor.ItemHeight = 16
        Me.lstArmor.Location = New System.Drawing.Point(3, 3)
        Me.lstArmor.Name = "lstArmor"
        Me.lstArmor.Size = New System.Drawing.Size(357, 31)
        Me.lstArmor.TabIndex = 4
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnLayers)
        Me.pnlButtons.Controls.Add(Me.btnCheckAll)
        Me.pnlButtons.Controls.Add(Me.btnClearAll)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 88)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(363, 30)
        Me.pnlButtons.TabIndex = 16
        '
        'btnLayers
        '
        Me.btnLayers.Image = My.Resources.Resources.alpha_16_layers
        Me.btnLayers.Location = New System.Drawing.Point(2, 3)
        Me.btnLayers.Name = "btnLayers"
        Me.btnLayers.Size = New System.Drawing.Size(94, 23)
        Me.btnLayers.TabIndex = 15
        Me.btnLayers.Text = "Layers..."
        Me.btnLayers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLayers.UseVisualStyleBackColor = True
        '
        'btnCheckAll
        '
        Me.btnCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckAll.Location = New System.Drawing.Point(167, 3)
        Me.btnCheckAll.Name = "btnCheckAll"
        Me.btnCheckAll.Size = New System.Drawing.Size(94, 23)
        Me.btnCheckAll.TabIndex = 2
        Me.btnCheckAll.Text = "Check All"
        Me.btnCheckAll.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.Location = New System.Drawing.Point(267, 3)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(94, 23)
        Me.btnClearAll.TabIndex = 3
        Me.btnClearAll.Text = "Clear All"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Location = New System.Drawing.Point(3, 16)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3)
        Me.Label11.Name = "Label11"
        Me.Label11.Padding = New System.Windows.Forms.Padding(3)
        Me.Label11.Size = New System.Drawing.Size(363, 35)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Check the items below that are currently in use. This will apply the armor values" &
    " to the locations covered. "
        '
        'lblOverlappingFortify
        '
        Me.lblOverlappingFortify.BackColor = System.Drawing.SystemColors.Info
        Me.lblOverlappingFortify.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblOverlappingFortify.Image = My.Resources.Resources.alpha_16_warning
        Me.lblOverlappingFortify.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblOverlappingFortify.Location = New System.Drawing.Point(3, 118)
        Me.lblOverlappingFortify.Name = "lblOverlappingFortify"
        Me.lblOverlappingFortify.ScaleImage = False
        Me.lblOverlappingFortify.Size = New System.Drawing.Size(363, 16)
        Me.lblOverlappingFortify.TabIndex = 19
        Me.lblOverlappingFortify.Text = "Overlapping fortify or deflection, only the best value is applied."
        '
        'pnlShieldsPane
        '
        Me.pnlShieldsPane.BackColor = System.Drawing.SystemColors.Window
        Me.pnlShieldsPane.Controls.Add(Me.grpShields)
        Me.pnlShieldsPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlShieldsPane.Location = New System.Drawing.Point(0, 0)
        Me.pnlShieldsPane.Name = "pnlShieldsPane"
        Me.pnlShieldsPane.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlShieldsPane.Size = New System.Drawing.Size(369, 90)
        Me.pnlShieldsPane.TabIndex = 15
        '
        'grpShields
        '
        Me.grpShields.Controls.Add(Me.pnlActiveShields)
        Me.grpShields.Controls.Add(Me.Label12)
        Me.grpShields.Controls.Add(Me.lblOverlapWarning)
        Me.grpShields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpShields.Location = New System.Drawing.Point(3, 3)
        Me.grpShields.Name = "grpShields"
        Me.grpShields.Size = New System.Drawing.Size(363, 84)
        Me.grpShields.TabIndex = 14
        Me.grpShields.TabStop = False
        Me.grpShields.Text = "Set Shields"
        '
        'pnlActiveShields
        '
        Me.pnlActiveShields.AutoScroll = True
        Me.pnlActiveShields.Controls.Add(Me.lblActiveShield)
        Me.pnlActiveShields.Controls.Add(Me.cmbActiveShieldArc)
        Me.pnlActiveShields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlActiveShields.Location = New System.Drawing.Point(3, 48)
        Me.pnlActiveShields.Name = "pnlActiveShields"
        Me.pnlActiveShields.Size = New System.Drawing.Size(357, 7)
        Me.pnlActiveShields.TabIndex = 12
        '
        'lblActiveShield
        '
        Me.lblActiveShield.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblActiveShield.Location = New System.Drawing.Point(3, 6)
        Me.lblActiveShield.Name = "lblActiveShield"
        Me.lblActiveShield.Size = New System.Drawing.Size(73, 18)
        Me.lblActiveShield.TabIndex = 3
        Me.lblActiveShield.Text = "Available shield"
        Me.lblActiveShield.Visible = False
        '
        'cmbActiveShieldArc
        '
        Me.cmbActiveShieldArc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbActiveShieldArc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbActiveShieldArc.FormattingEnabled = True
        Me.cmbActiveShieldArc.Items.AddRange(New Object() {"None", "Left Arm", "Right Arm", "Back"})
        Me.cmbActiveShieldArc.Location = New System.Drawing.Point(54, 3)
        Me.cmbActiveShieldArc.Name = "cmbActiveShieldArc"
        Me.cmbActiveShieldArc.Size = New System.Drawing.Size(147, 21)
        Me.cmbActiveShieldArc.TabIndex = 2
        Me.cmbActiveShieldArc.Visible = False
        '
        'Label12
        '
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label12.Location = New System.Drawing.Point(3, 16)
        Me.Label12.Margin = New System.Windows.Forms.Padding(3)
        Me.Label12.Name = "Label12"
        Me.Label12.Padding = New System.Windows.Forms.Padding(3)
        Me.Label12.Size = New System.Drawing.Size(357, 32)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Select how your character is carrying the active shield(s) to set the protection " &
    "arcs."
        '
        'lblOverlapWarning
        '
        Me.lblOverlapWarning.BackColor = System.Drawing.SystemColors.Info
        Me.lblOverlapWarning.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblOverlapWarning.Image = CType(resources.GetObject("lblOverlapWarning.Image"), System.Drawing.Image)
        Me.lblOverlapWarning.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblOverlapWarning.Location = New System.Drawing.Point(3, 55)
        Me.lblOverlapWarning.Name = "lblOverlapWarning"
        Me.lblOverlapWarning.ScaleImage = False
        Me.lblOverlapWarning.Size = New System.Drawing.Size(357, 26)
        Me.lblOverlapWarning.TabIndex = 14
        Me.lblOverlapWarning.Text = "Overlapping arcs provide only the best protection value, not the combined values," &
    " of the overlapping arcs."
        '
        'pnlCheckbox
        '
        Me.pnlCheckbox.AutoSize = True
        Me.pnlCheckbox.Controls.Add(Me.blockExplainerChecks)
        Me.pnlCheckbox.Controls.Add(Me.lblNoAutocalc)
        Me.pnlCheckbox.Controls.Add(Me.chkAutoCalc)
        Me.pnlCheckbox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCheckbox.Location = New System.Drawing.Point(3, 234)
        Me.pnlCheckbox.Name = "pnlCheckbox"
        Me.pnlCheckbox.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlCheckbox.Size = New System.Drawing.Size(369, 133)
        Me.pnlCheckbox.TabIndex = 1
        '
        'blockExplainerChecks
        '
        Me.blockExplainerChecks.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainerChecks.BoxColor = System.Drawing.Color.Green
        Me.blockExplainerChecks.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainerChecks.Controls.Add(Me.MiserWarningLabel5)
        Me.blockExplainerChecks.Controls.Add(Me.chkExplainerChecks)
        Me.blockExplainerChecks.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainerChecks.ForeColor = System.Drawing.Color.Black
        Me.blockExplainerChecks.Image = Nothing
        Me.blockExplainerChecks.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainerChecks.Location = New System.Drawing.Point(3, 33)
        Me.blockExplainerChecks.Name = "blockExplainerChecks"
        Me.blockExplainerChecks.Prompt = ""
        Me.blockExplainerChecks.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainerChecks.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainerChecks.ScaleImage = False
        Me.blockExplainerChecks.ShowImage = False
        Me.blockExplainerChecks.Size = New System.Drawing.Size(363, 97)
        Me.blockExplainerChecks.SubduedTitle = True
        Me.blockExplainerChecks.TabIndex = 45
        Me.blockExplainerChecks.Title = "Protection Options"
        Me.blockExplainerChecks.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainerChecks.TitleForeColor = System.Drawing.Color.White
        '
        'MiserWarningLabel5
        '
        Me.MiserWarningLabel5.Image = My.Resources.Resources.alpha_16_shield
        Me.MiserWarningLabel5.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel5.Location = New System.Drawing.Point(9, 23)
        Me.MiserWarningLabel5.Name = "MiserWarningLabel5"
        Me.MiserWarningLabel5.ScaleImage = False
        Me.MiserWarningLabel5.Size = New System.Drawing.Size(345, 39)
        Me.MiserWarningLabel5.TabIndex = 14
        Me.MiserWarningLabel5.Text = "To enter your own protection values, turn off ""Always auto-calculate"" and DO NOT" &
    " apply ANY armor. Values you enter will then be remembered instead of replaced." &
    ""
        '
        'chkExplainerChecks
        '
        Me.chkExplainerChecks.AutoSize = True
        Me.chkExplainerChecks.Location = New System.Drawing.Point(9, 68)
        Me.chkExplainerChecks.Name = "chkExplainerChecks"
        Me.chkExplainerChecks.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainerChecks.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainerChecks.TabIndex = 3
        Me.chkExplainerChecks.Text = "Hide this message"
        Me.chkExplainerChecks.UseVisualStyleBackColor = False
        '
        'lblNoAutocalc
        '
        Me.lblNoAutocalc.BackColor = System.Drawing.SystemColors.Info
        Me.lblNoAutocalc.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNoAutocalc.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblNoAutocalc.Location = New System.Drawing.Point(3, 20)
        Me.lblNoAutocalc.Name = "lblNoAutocalc"
        Me.lblNoAutocalc.Size = New System.Drawing.Size(363, 13)
        Me.lblNoAutocalc.TabIndex = 7
        Me.lblNoAutocalc.Text = "This option is not available for this loadout."
        '
        'chkAutoCalc
        '
        Me.chkAutoCalc.AutoSize = True
        Me.chkAutoCalc.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAutoCalc.Location = New System.Drawing.Point(3, 3)
        Me.chkAutoCalc.Name = "chkAutoCalc"
        Me.chkAutoCalc.Size = New System.Drawing.Size(363, 17)
        Me.chkAutoCalc.TabIndex = 5
        Me.chkAutoCalc.Text = "Always auto-calculate all location armor values."
        Me.ToolTip1.SetToolTip(Me.chkAutoCalc, "Uncheck to allow manual entry of DR/DB values.")
        Me.chkAutoCalc.UseVisualStyleBackColor = True
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.pnlGeneral)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(375, 370)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Other"
        '
        'pnlGeneral
        '
        Me.pnlGeneral.AutoScroll = True
        Me.pnlGeneral.Controls.Add(Me.GroupBox1)
        Me.pnlGeneral.Controls.Add(Me.GroupBox2)
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGeneral.Location = New System.Drawing.Point(3, 3)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(369, 364)
        Me.pnlGeneral.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.txtOtherDB)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtOtherDR)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(363, 225)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Damage Resistance && Defense Bonus"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lstOtherSources)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.txtDBBonus)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtDRBonus)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 89)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "From Other Sources"
        '
        'lstOtherSources
        '
        Me.lstOtherSources.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstOtherSources.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstOtherSources.FormattingEnabled = True
        Me.lstOtherSources.IntegralHeight = False
        Me.lstOtherSources.Location = New System.Drawing.Point(6, 45)
        Me.lstOtherSources.Name = "lstOtherSources"
        Me.lstOtherSources.Size = New System.Drawing.Size(339, 38)
        Me.lstOtherSources.TabIndex = 6
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(221, 22)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(92, 19)
        Me.Label22.TabIndex = 5
        Me.Label22.Text = "not inc. shields"
        '
        'txtDBBonus
        '
        Me.txtDBBonus.Location = New System.Drawing.Point(181, 19)
        Me.txtDBBonus.Name = "txtDBBonus"
        Me.txtDBBonus.ReadOnly = True
        Me.txtDBBonus.Size = New System.Drawing.Size(34, 20)
        Me.txtDBBonus.TabIndex = 4
        Me.txtDBBonus.Text = "99"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "DR Bonus"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(120, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "DB Bonus"
        '
        'txtDRBonus
        '
        Me.txtDRBonus.Location = New System.Drawing.Point(68, 19)
        Me.txtDRBonus.Name = "txtDRBonus"
        Me.txtDRBonus.ReadOnly = True
        Me.txtDRBonus.Size = New System.Drawing.Size(34, 20)
        Me.txtDRBonus.TabIndex = 3
        Me.txtDRBonus.Text = "99"
        '
        'txtOtherDB
        '
        Me.txtOtherDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOtherDB.Location = New System.Drawing.Point(5, 182)
        Me.txtOtherDB.Multiline = True
        Me.txtOtherDB.Name = "txtOtherDB"
        Me.txtOtherDB.Size = New System.Drawing.Size(352, 36)
        Me.txtOtherDB.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 166)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Other DB Notes"
        '
        'txtOtherDR
        '
        Me.txtOtherDR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOtherDR.Location = New System.Drawing.Point(5, 127)
        Me.txtOtherDR.Multiline = True
        Me.txtOtherDR.Name = "txtOtherDR"
        Me.txtOtherDR.Size = New System.Drawing.Size(352, 36)
        Me.txtOtherDR.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Other DR Notes"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cmbBlock)
        Me.GroupBox2.Controls.Add(Me.cmbParry)
        Me.GroupBox2.Controls.Add(Me.txtBlockBonus)
        Me.GroupBox2.Controls.Add(Me.txtParryBonus)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 234)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(363, 127)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Active Defenses"
        '
        'cmbBlock
        '
        Me.cmbBlock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBlock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBlock.FormattingEnabled = True
        Me.cmbBlock.Location = New System.Drawing.Point(42, 100)
        Me.cmbBlock.Name = "cmbBlock"
        Me.cmbBlock.Size = New System.Drawing.Size(274, 21)
        Me.cmbBlock.TabIndex = 8
        '
        'cmbParry
        '
        Me.cmbParry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbParry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParry.FormattingEnabled = True
        Me.cmbParry.Location = New System.Drawing.Point(42, 73)
        Me.cmbParry.Name = "cmbParry"
        Me.cmbParry.Size = New System.Drawing.Size(274, 21)
        Me.cmbParry.TabIndex = 7
        '
        'txtBlockBonus
        '
        Me.txtBlockBonus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBlockBonus.Location = New System.Drawing.Point(323, 100)
        Me.txtBlockBonus.Name = "txtBlockBonus"
        Me.txtBlockBonus.ReadOnly = True
        Me.txtBlockBonus.Size = New System.Drawing.Size(34, 20)
        Me.txtBlockBonus.TabIndex = 6
        Me.txtBlockBonus.Text = "99"
        '
        'txtParryBonus
        '
        Me.txtParryBonus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParryBonus.Location = New System.Drawing.Point(323, 73)
        Me.txtParryBonus.Name = "txtParryBonus"
        Me.txtParryBonus.ReadOnly = True
        Me.txtParryBonus.Size = New System.Drawing.Size(34, 20)
        Me.txtParryBonus.TabIndex = 5
        Me.txtParryBonus.Text = "99"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(320, 57)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Bonus"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(39, 57)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Using"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 103)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(34, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Block"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Parry"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(6, 19)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(351, 38)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Select skills here. For specific equipment items, see the information for those i" &
    "tems."
        '
        'C1DockingTabPage4
        '
        Me.C1DockingTabPage4.Controls.Add(Me.pnlLocations)
        Me.C1DockingTabPage4.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage4.Name = "C1DockingTabPage4"
        Me.C1DockingTabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.C1DockingTabPage4.Size = New System.Drawing.Size(375, 370)
        Me.C1DockingTabPage4.TabIndex = 3
        Me.C1DockingTabPage4.Text = "Body && Locations"
        '
        'pnlLocations
        '
        Me.pnlLocations.Controls.Add(Me.Panel1)
        Me.pnlLocations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLocations.Location = New System.Drawing.Point(3, 3)
        Me.pnlLocations.Name = "pnlLocations"
        Me.pnlLocations.Size = New System.Drawing.Size(369, 364)
        Me.pnlLocations.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnImageBrowse)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.btnSave)
        Me.Panel1.Controls.Add(Me.txtBodyDescription)
        Me.Panel1.Controls.Add(Me.btnResetLocations)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.btnImportFrom)
        Me.Panel1.Controls.Add(Me.cmbBodyImages)
        Me.Panel1.Controls.Add(Me.flexgrid)
        Me.Panel1.Controls.Add(Me.cmbBodyTypes)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(369, 364)
        Me.Panel1.TabIndex = 11
        '
        'btnImageBrowse
        '
        Me.btnImageBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImageBrowse.Image = My.Resources.Resources.alpha_16_open
        Me.btnImageBrowse.Location = New System.Drawing.Point(329, 68)
        Me.btnImageBrowse.Name = "btnImageBrowse"
        Me.btnImageBrowse.Size = New System.Drawing.Size(37, 23)
        Me.btnImageBrowse.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnImageBrowse, "Load a custom image")
        Me.btnImageBrowse.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(3, 33)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(65, 21)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Description"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(179, 338)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(83, 23)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save Body..."
        Me.ToolTip1.SetToolTip(Me.btnSave, "Save body and location details to your custom book...")
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'txtBodyDescription
        '
        Me.txtBodyDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBodyDescription.Location = New System.Drawing.Point(74, 30)
        Me.txtBodyDescription.Multiline = True
        Me.txtBodyDescription.Name = "txtBodyDescription"
        Me.txtBodyDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBodyDescription.Size = New System.Drawing.Size(292, 34)
        Me.txtBodyDescription.TabIndex = 3
        '
        'btnResetLocations
        '
        Me.btnResetLocations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnResetLocations.Location = New System.Drawing.Point(3, 338)
        Me.btnResetLocations.Name = "btnResetLocations"
        Me.btnResetLocations.Size = New System.Drawing.Size(83, 23)
        Me.btnResetLocations.TabIndex = 8
        Me.btnResetLocations.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.btnResetLocations, "Reset locations to default values.")
        Me.btnResetLocations.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(3, 73)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 21)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Image"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnImportFrom
        '
        Me.btnImportFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportFrom.Location = New System.Drawing.Point(92, 338)
        Me.btnImportFrom.Name = "btnImportFrom"
        Me.btnImportFrom.Size = New System.Drawing.Size(83, 23)
        Me.btnImportFrom.TabIndex = 9
        Me.btnImportFrom.Text = "Copy From..."
        Me.ToolTip1.SetToolTip(Me.btnImportFrom, "Copy location information from another loadout...")
        Me.btnImportFrom.UseVisualStyleBackColor = True
        '
        'cmbBodyImages
        '
        Me.cmbBodyImages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBodyImages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBodyImages.FormattingEnabled = True
        Me.cmbBodyImages.Location = New System.Drawing.Point(74, 70)
        Me.cmbBodyImages.Name = "cmbBodyImages"
        Me.cmbBodyImages.Size = New System.Drawing.Size(251, 21)
        Me.cmbBodyImages.TabIndex = 5
        '
        'flexgrid
        '
        Me.flexgrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexgrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexgrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexgrid.ColumnInfo = "2,1,0,0,0,95,Columns:0{AllowSorting:False;AllowDragging:False;AllowEditing:False;" &
    "}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{AllowSorting:False;AllowDragging:False;Style:""DataType:System.String;TextAli" &
    "gn:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.flexgrid.ExtendLastCol = True
        Me.flexgrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.flexgrid.Location = New System.Drawing.Point(3, 120)
        Me.flexgrid.Name = "flexgrid"
        Me.flexgrid.Rows.Count = 2
        Me.flexgrid.Rows.DefaultSize = 19
        Me.flexgrid.Size = New System.Drawing.Size(363, 213)
        Me.flexgrid.StyleInfo = resources.GetString("flexgrid.StyleInfo")
        Me.flexgrid.TabIndex = 7
        '
        'cmbBodyTypes
        '
        Me.cmbBodyTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBodyTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBodyTypes.FormattingEnabled = True
        Me.cmbBodyTypes.Location = New System.Drawing.Point(74, 3)
        Me.cmbBodyTypes.Name = "cmbBodyTypes"
        Me.cmbBodyTypes.Size = New System.Drawing.Size(292, 21)
        Me.cmbBodyTypes.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(3, 6)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 21)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Body Type"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'C1DockingTabPage3
        '
        Me.C1DockingTabPage3.Controls.Add(Me.pnlHitTable)
        Me.C1DockingTabPage3.Controls.Add(Me.blockHitTableExplainer)
        Me.C1DockingTabPage3.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage3.Name = "C1DockingTabPage3"
        Me.C1DockingTabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.C1DockingTabPage3.Size = New System.Drawing.Size(375, 370)
        Me.C1DockingTabPage3.TabIndex = 4
        Me.C1DockingTabPage3.Text = "Hit Table"
        '
        'pnlHitTable
        '
        Me.pnlHitTable.Controls.Add(Me.SplitContainer1)
        Me.pnlHitTable.Controls.Add(Me.lblBodyType)
        Me.pnlHitTable.Controls.Add(Me.Label20)
        Me.pnlHitTable.Controls.Add(Me.Label17)
        Me.pnlHitTable.Controls.Add(Me.txtHitTableDescription)
        Me.pnlHitTable.Controls.Add(Me.btnSaveHitTable)
        Me.pnlHitTable.Controls.Add(Me.btnCopyHitTable)
        Me.pnlHitTable.Controls.Add(Me.btnResetHitTable)
        Me.pnlHitTable.Controls.Add(Me.Label19)
        Me.pnlHitTable.Controls.Add(Me.cmbHitTables)
        Me.pnlHitTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHitTable.Location = New System.Drawing.Point(3, 3)
        Me.pnlHitTable.Name = "pnlHitTable"
        Me.pnlHitTable.Size = New System.Drawing.Size(369, 286)
        Me.pnlHitTable.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.SplitContainer1.Location = New System.Drawing.Point(-4, 96)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.flexHitTable)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.flexHitNotes)
        Me.SplitContainer1.Size = New System.Drawing.Size(370, 158)
        Me.SplitContainer1.SplitterDistance = 90
        Me.SplitContainer1.TabIndex = 14
        '
        'flexHitTable
        '
        Me.flexHitTable.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexHitTable.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexHitTable.ColumnInfo = resources.GetString("flexHitTable.ColumnInfo")
        Me.flexHitTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexHitTable.ExtendLastCol = True
        Me.flexHitTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.flexHitTable.Location = New System.Drawing.Point(0, 0)
        Me.flexHitTable.Name = "flexHitTable"
        Me.flexHitTable.Rows.Count = 2
        Me.flexHitTable.Rows.DefaultSize = 19
        Me.flexHitTable.Size = New System.Drawing.Size(370, 90)
        Me.flexHitTable.StyleInfo = resources.GetString("flexHitTable.StyleInfo")
        Me.flexHitTable.TabIndex = 7
        '
        'flexHitNotes
        '
        Me.flexHitNotes.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexHitNotes.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexHitNotes.ColumnInfo = resources.GetString("flexHitNotes.ColumnInfo")
        Me.flexHitNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexHitNotes.ExtendLastCol = True
        Me.flexHitNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.flexHitNotes.Location = New System.Drawing.Point(0, 0)
        Me.flexHitNotes.Name = "flexHitNotes"
        Me.flexHitNotes.Rows.Count = 2
        Me.flexHitNotes.Rows.DefaultSize = 19
        Me.flexHitNotes.Size = New System.Drawing.Size(370, 64)
        Me.flexHitNotes.StyleInfo = resources.GetString("flexHitNotes.StyleInfo")
        Me.flexHitNotes.TabIndex = 13
        '
        'lblBodyType
        '
        Me.lblBodyType.Location = New System.Drawing.Point(74, 6)
        Me.lblBodyType.Name = "lblBodyType"
        Me.lblBodyType.Size = New System.Drawing.Size(260, 14)
        Me.lblBodyType.TabIndex = 12
        Me.lblBodyType.Text = "Label23"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(3, 6)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(65, 21)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = "Body Type"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(3, 59)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(65, 21)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Description"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtHitTableDescription
        '
        Me.txtHitTableDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHitTableDescription.Location = New System.Drawing.Point(74, 56)
        Me.txtHitTableDescription.Multiline = True
        Me.txtHitTableDescription.Name = "txtHitTableDescription"
        Me.txtHitTableDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHitTableDescription.Size = New System.Drawing.Size(292, 34)
        Me.txtHitTableDescription.TabIndex = 3
        '
        'btnSaveHitTable
        '
        Me.btnSaveHitTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveHitTable.Enabled = False
        Me.btnSaveHitTable.Location = New System.Drawing.Point(181, 260)
        Me.btnSaveHitTable.Name = "btnSaveHitTable"
        Me.btnSaveHitTable.Size = New System.Drawing.Size(83, 23)
        Me.btnSaveHitTable.TabIndex = 10
        Me.btnSaveHitTable.Text = "Save Table..."
        Me.ToolTip1.SetToolTip(Me.btnSaveHitTable, "Save body and location details to your custom book...")
        Me.btnSaveHitTable.UseVisualStyleBackColor = True
        '
        'btnCopyHitTable
        '
        Me.btnCopyHitTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopyHitTable.Enabled = False
        Me.btnCopyHitTable.Location = New System.Drawing.Point(92, 260)
        Me.btnCopyHitTable.Name = "btnCopyHitTable"
        Me.btnCopyHitTable.Size = New System.Drawing.Size(83, 23)
        Me.btnCopyHitTable.TabIndex = 9
        Me.btnCopyHitTable.Text = "Copy From..."
        Me.ToolTip1.SetToolTip(Me.btnCopyHitTable, "Copy location information from another loadout...")
        Me.btnCopyHitTable.UseVisualStyleBackColor = True
        '
        'btnResetHitTable
        '
        Me.btnResetHitTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnResetHitTable.Enabled = False
        Me.btnResetHitTable.Location = New System.Drawing.Point(3, 260)
        Me.btnResetHitTable.Name = "btnResetHitTable"
        Me.btnResetHitTable.Size = New System.Drawing.Size(83, 23)
        Me.btnResetHitTable.TabIndex = 8
        Me.btnResetHitTable.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.btnResetHitTable, "Reset locations to default values.")
        Me.btnResetHitTable.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(3, 32)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(65, 21)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Hit Table"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbHitTables
        '
        Me.cmbHitTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHitTables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHitTables.FormattingEnabled = True
        Me.cmbHitTables.Location = New System.Drawing.Point(74, 29)
        Me.cmbHitTables.Name = "cmbHitTables"
        Me.cmbHitTables.Size = New System.Drawing.Size(292, 21)
        Me.cmbHitTables.TabIndex = 1
        '
        'blockHitTableExplainer
        '
        Me.blockHitTableExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockHitTableExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockHitTableExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockHitTableExplainer.Controls.Add(Me.Label18)
        Me.blockHitTableExplainer.Controls.Add(Me.chkHitLocationsExplainer)
        Me.blockHitTableExplainer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.blockHitTableExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockHitTableExplainer.Image = Nothing
        Me.blockHitTableExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockHitTableExplainer.Location = New System.Drawing.Point(3, 289)
        Me.blockHitTableExplainer.Name = "blockHitTableExplainer"
        Me.blockHitTableExplainer.Prompt = ""
        Me.blockHitTableExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockHitTableExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockHitTableExplainer.ScaleImage = False
        Me.blockHitTableExplainer.ShowImage = False
        Me.blockHitTableExplainer.Size = New System.Drawing.Size(369, 78)
        Me.blockHitTableExplainer.SubduedTitle = True
        Me.blockHitTableExplainer.TabIndex = 46
        Me.blockHitTableExplainer.Title = "Hit Location Tables"
        Me.blockHitTableExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockHitTableExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(9, 20)
        Me.Label18.MaximumSize = New System.Drawing.Size(351, 0)
        Me.Label18.MinimumSize = New System.Drawing.Size(351, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(351, 26)
        Me.Label18.TabIndex = 14
        Me.Label18.Text = "The Hit Location Table is stored alongside the Locations data. You can set a diffe" &
    "rent Hit Location Table for every Loadout."
        '
        'chkHitLocationsExplainer
        '
        Me.chkHitLocationsExplainer.AutoSize = True
        Me.chkHitLocationsExplainer.Location = New System.Drawing.Point(9, 49)
        Me.chkHitLocationsExplainer.Name = "chkHitLocationsExplainer"
        Me.chkHitLocationsExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkHitLocationsExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkHitLocationsExplainer.TabIndex = 3
        Me.chkHitLocationsExplainer.Text = "Hide this message"
        Me.chkHitLocationsExplainer.UseVisualStyleBackColor = False
        '
        'chkFitImage
        '
        Me.chkFitImage.AutoSize = True
        Me.chkFitImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkFitImage.Location = New System.Drawing.Point(0, 0)
        Me.chkFitImage.Name = "chkFitImage"
        Me.chkFitImage.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkFitImage.Size = New System.Drawing.Size(411, 17)
        Me.chkFitImage.TabIndex = 6
        Me.chkFitImage.Text = "Scale the image to fit the display area."
        Me.ToolTip1.SetToolTip(Me.chkFitImage, "Check to scale the image to fit the display area. Small sizes may result in locati" &
    "on boxes being difficult to use.")
        Me.chkFitImage.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(737, 480)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(656, 480)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "The character's active loadout is"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(4, 32)
        Me.Label21.Margin = New System.Windows.Forms.Padding(3)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(207, 13)
        Me.Label21.TabIndex = 9
        Me.Label21.Text = "You are currently assigning protection for"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbLoadOuts
        '
        Me.cmbLoadOuts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoadOuts.FormattingEnabled = True
        Me.cmbLoadOuts.Items.AddRange(New Object() {"All unassigned items"})
        Me.cmbLoadOuts.Location = New System.Drawing.Point(217, 29)
        Me.cmbLoadOuts.Name = "cmbLoadOuts"
        Me.cmbLoadOuts.Size = New System.Drawing.Size(153, 21)
        Me.cmbLoadOuts.TabIndex = 10
        '
        'pnlLoadOuts
        '
        Me.pnlLoadOuts.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLoadOuts.Controls.Add(Me.txtCharacterLoadout)
        Me.pnlLoadOuts.Controls.Add(Me.cmbLoadOuts)
        Me.pnlLoadOuts.Controls.Add(Me.Label1)
        Me.pnlLoadOuts.Controls.Add(Me.Label21)
        Me.pnlLoadOuts.Location = New System.Drawing.Point(3, 3)
        Me.pnlLoadOuts.Name = "pnlLoadOuts"
        Me.pnlLoadOuts.Size = New System.Drawing.Size(377, 55)
        Me.pnlLoadOuts.TabIndex = 11
        '
        'txtCharacterLoadout
        '
        Me.txtCharacterLoadout.Location = New System.Drawing.Point(217, 3)
        Me.txtCharacterLoadout.Name = "txtCharacterLoadout"
        Me.txtCharacterLoadout.ReadOnly = True
        Me.txtCharacterLoadout.Size = New System.Drawing.Size(153, 20)
        Me.txtCharacterLoadout.TabIndex = 11
        Me.txtCharacterLoadout.Text = "All unassigned items"
        '
        'pnlWindow
        '
        Me.pnlWindow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWindow.BackColor = System.Drawing.SystemColors.Window
        Me.pnlWindow.Controls.Add(Me.splitPaperdoll)
        Me.pnlWindow.Controls.Add(Me.pnlLoadOuts)
        Me.pnlWindow.Controls.Add(Me.tabArmor)
        Me.pnlWindow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlWindow.Location = New System.Drawing.Point(12, 12)
        Me.pnlWindow.Name = "pnlWindow"
        Me.pnlWindow.Size = New System.Drawing.Size(800, 462)
        Me.pnlWindow.TabIndex = 12
        '
        'splitPaperdoll
        '
        Me.splitPaperdoll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splitPaperdoll.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitPaperdoll.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitPaperdoll.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.splitPaperdoll.Location = New System.Drawing.Point(386, 3)
        Me.splitPaperdoll.Name = "splitPaperdoll"
        Me.splitPaperdoll.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitPaperdoll.Panel1
        '
        Me.splitPaperdoll.Panel1.Controls.Add(Me.pnlContainer)
        Me.splitPaperdoll.Panel1.Controls.Add(Me.pnlScale)
        Me.splitPaperdoll.Panel1.Controls.Add(Me.blockExplainer)
        '
        'splitPaperdoll.Panel2
        '
        Me.splitPaperdoll.Panel2.Controls.Add(Me.lstLayers)
        Me.splitPaperdoll.Panel2.Controls.Add(Me.pnlLayersButtons)
        Me.splitPaperdoll.Size = New System.Drawing.Size(411, 456)
        Me.splitPaperdoll.SplitterDistance = 379
        Me.splitPaperdoll.TabIndex = 14
        '
        'pnlScale
        '
        Me.pnlScale.AutoSize = True
        Me.pnlScale.BackColor = System.Drawing.SystemColors.Window
        Me.pnlScale.Controls.Add(Me.chkFitImage)
        Me.pnlScale.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlScale.Location = New System.Drawing.Point(0, 362)
        Me.pnlScale.Name = "pnlScale"
        Me.pnlScale.Size = New System.Drawing.Size(411, 17)
        Me.pnlScale.TabIndex = 45
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel1)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel3)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel4)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel6)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Image = Nothing
        Me.blockExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainer.Location = New System.Drawing.Point(0, 0)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.ScaleImage = False
        Me.blockExplainer.ShowImage = False
        Me.blockExplainer.Size = New System.Drawing.Size(411, 180)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 44
        Me.blockExplainer.Title = "Protection Image"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.Image = My.Resources.Resources.swatch_16_orange
        Me.MiserWarningLabel1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(9, 23)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(393, 26)
        Me.MiserWarningLabel1.TabIndex = 10
        Me.MiserWarningLabel1.Text = "Selecting list box items will highlight covered location boxes. Selecting a locat" &
    "ion box will highlight items that cover it."
        '
        'MiserWarningLabel3
        '
        Me.MiserWarningLabel3.Image = My.Resources.Resources.swatch_16_red
        Me.MiserWarningLabel3.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel3.Location = New System.Drawing.Point(9, 55)
        Me.MiserWarningLabel3.Name = "MiserWarningLabel3"
        Me.MiserWarningLabel3.ScaleImage = False
        Me.MiserWarningLabel3.Size = New System.Drawing.Size(393, 26)
        Me.MiserWarningLabel3.TabIndex = 12
        Me.MiserWarningLabel3.Text = "Layer penalties apply. The number of layers is in parentheses in the location hea" &
    "der."
        '
        'MiserWarningLabel4
        '
        Me.MiserWarningLabel4.Image = My.Resources.Resources.alpha_16_physical
        Me.MiserWarningLabel4.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel4.Location = New System.Drawing.Point(9, 87)
        Me.MiserWarningLabel4.Name = "MiserWarningLabel4"
        Me.MiserWarningLabel4.ScaleImage = False
        Me.MiserWarningLabel4.Size = New System.Drawing.Size(393, 26)
        Me.MiserWarningLabel4.TabIndex = 13
        Me.MiserWarningLabel4.Text = "This icon indicates that stacking rules prevented some Fortify values from being " &
    "applied."
        '
        'MiserWarningLabel6
        '
        Me.MiserWarningLabel6.Image = My.Resources.Resources.alpha_16_deflect
        Me.MiserWarningLabel6.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel6.Location = New System.Drawing.Point(9, 119)
        Me.MiserWarningLabel6.Name = "MiserWarningLabel6"
        Me.MiserWarningLabel6.ScaleImage = False
        Me.MiserWarningLabel6.Size = New System.Drawing.Size(393, 26)
        Me.MiserWarningLabel6.TabIndex = 14
        Me.MiserWarningLabel6.Text = "This icon indicates that stacking rules prevented some Deflect values from being " &
    "applied."
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 151)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'lstLayers
        '
        Me.lstLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLayers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstLayers.IntegralHeight = False
        Me.lstLayers.Location = New System.Drawing.Point(0, 0)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.Size = New System.Drawing.Size(411, 50)
        Me.lstLayers.TabIndex = 13
        '
        'pnlLayersButtons
        '
        Me.pnlLayersButtons.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLayersButtons.Controls.Add(Me.btnNoPlusses)
        Me.pnlLayersButtons.Controls.Add(Me.btnOrientation)
        Me.pnlLayersButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLayersButtons.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlLayersButtons.Location = New System.Drawing.Point(0, 50)
        Me.pnlLayersButtons.Name = "pnlLayersButtons"
        Me.pnlLayersButtons.Size = New System.Drawing.Size(411, 23)
        Me.pnlLayersButtons.TabIndex = 14
        '
        'btnNoPlusses
        '
        Me.btnNoPlusses.Location = New System.Drawing.Point(81, 0)
        Me.btnNoPlusses.Name = "btnNoPlusses"
        Me.btnNoPlusses.Size = New System.Drawing.Size(75, 23)
        Me.btnNoPlusses.TabIndex = 1
        Me.btnNoPlusses.Text = "Value Sep."
        Me.btnNoPlusses.UseVisualStyleBackColor = True
        '
        'btnOrientation
        '
        Me.btnOrientation.Location = New System.Drawing.Point(0, 0)
        Me.btnOrientation.Name = "btnOrientation"
        Me.btnOrientation.Size = New System.Drawing.Size(75, 23)
        Me.btnOrientation.TabIndex = 0
        Me.btnOrientation.Text = "Horizontal"
        Me.btnOrientation.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = My.Resources.Resources.alpha_16_box_open
        Me.Button1.Location = New System.Drawing.Point(12, 480)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(158, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Loadout Manager"
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'frmProtection
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(824, 515)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.pnlWindow)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 480)
        Me.Name = "frmProtection"
        Me.Text = "Protection"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlContainer.ResumeLayout(False)
        CType(Me.tabArmor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabArmor.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.C1DockingTabPage2.PerformLayout()
        Me.splitArmor.Panel1.ResumeLayout(False)
        Me.splitArmor.Panel2.ResumeLayout(False)
        CType(Me.splitArmor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitArmor.ResumeLayout(False)
        Me.pnlArmorPane.ResumeLayout(False)
        Me.grpArmor.ResumeLayout(False)
        Me.pnlArmorList.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlShieldsPane.ResumeLayout(False)
        Me.grpShields.ResumeLayout(False)
        Me.pnlActiveShields.ResumeLayout(False)
        Me.pnlCheckbox.ResumeLayout(False)
        Me.pnlCheckbox.PerformLayout()
        Me.blockExplainerChecks.ResumeLayout(False)
        Me.blockExplainerChecks.PerformLayout()
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.pnlGeneral.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.C1DockingTabPage4.ResumeLayout(False)
        Me.pnlLocations.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.flexgrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage3.ResumeLayout(False)
        Me.pnlHitTable.ResumeLayout(False)
        Me.pnlHitTable.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.flexHitTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexHitNotes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.blockHitTableExplainer.ResumeLayout(False)
        Me.blockHitTableExplainer.PerformLayout()
        Me.pnlLoadOuts.ResumeLayout(False)
        Me.pnlLoadOuts.PerformLayout()
        Me.pnlWindow.ResumeLayout(False)
        Me.splitPaperdoll.Panel1.ResumeLayout(False)
        Me.splitPaperdoll.Panel1.PerformLayout()
        Me.splitPaperdoll.Panel2.ResumeLayout(False)
        CType(Me.splitPaperdoll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitPaperdoll.ResumeLayout(False)
        Me.pnlScale.ResumeLayout(False)
        Me.pnlScale.PerformLayout()
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.pnlLayersButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
