Partial Class frmBuildBook
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBuildBook))
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.tabTabs = New C1.Win.C1Command.C1DockingTab
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter = New System.Windows.Forms.SplitContainer
        Me.pnlBackground = New System.Windows.Forms.Panel
        Me.lstBox = New System.Windows.Forms.ListBox
        Me.panelLibraryButtons = New System.Windows.Forms.Panel
        Me.btnDeleteTraits = New System.Windows.Forms.Button
        Me.panelLibraryHeader = New System.Windows.Forms.Panel
        Me.labelLibraryHeaderCaption = New System.Windows.Forms.Label
        Me.labelLibraryHeaderImage = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lstDeleted = New System.Windows.Forms.ListBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnRestoreTraits = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlCats = New System.Windows.Forms.Panel
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnFilter = New System.Windows.Forms.Button
        Me.btnFilterClear = New System.Windows.Forms.Button
        Me.MiserAutoHeightLabel6 = New MiserAutoHeightLabel
        Me.cmbCats = New System.Windows.Forms.ComboBox
        Me.cmbTraits = New System.Windows.Forms.ComboBox
        Me.MiserAutoHeightLabel1 = New MiserAutoHeightLabel
        Me.MiserAutoHeightLabel2 = New MiserAutoHeightLabel
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.lstBoxMods = New System.Windows.Forms.ListBox
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.btnDeleteMods = New System.Windows.Forms.Button
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.lstDeletedMods = New System.Windows.Forms.ListBox
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.btnRestoreMods = New System.Windows.Forms.Button
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.MiserAutoHeightLabel7 = New MiserAutoHeightLabel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.cmbModCats = New System.Windows.Forms.ComboBox
        Me.MiserAutoHeightLabel9 = New MiserAutoHeightLabel
        Me.C1DockingTabPage3 = New C1.Win.C1Command.C1DockingTabPage
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.blockDefaultCharCampaign = New MiserOptionsBlock
        Me.Panel17 = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtCampaignName = New System.Windows.Forms.TextBox
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtTL = New System.Windows.Forms.TextBox
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtBasePoints = New System.Windows.Forms.TextBox
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.lblDisadLimit = New System.Windows.Forms.Label
        Me.txtDisadLimit = New System.Windows.Forms.TextBox
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.lblQuirkLimit = New System.Windows.Forms.Label
        Me.txtQuirkLimit = New System.Windows.Forms.TextBox
        Me.chkHasDisadLimit = New System.Windows.Forms.CheckBox
        Me.chkHasQuirkLimit = New System.Windows.Forms.CheckBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.blockDefaultCharRules = New MiserOptionsBlock
        Me.UsrWarningLabel6 = New MiserWarningLabel
        Me.Panel18 = New System.Windows.Forms.Panel
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtRuleOf = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.chkGlobalRuleOf = New System.Windows.Forms.CheckBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.chkUseDiceAddsConversion = New System.Windows.Forms.CheckBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.chkModMultPercents = New System.Windows.Forms.CheckBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.chkAllowNonIQOptSpecs = New System.Windows.Forms.CheckBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.chkAllowStackingDeflect = New System.Windows.Forms.CheckBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.chkAllowStackingFortify = New System.Windows.Forms.CheckBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.chkNoDefaultLevelDiscount = New System.Windows.Forms.CheckBox
        Me.Label73 = New System.Windows.Forms.Label
        Me.pnlErrors = New System.Windows.Forms.Panel
        Me.Errors = New usrErrorLister
        Me.Panel19 = New System.Windows.Forms.Panel
        Me.chkIncludeRules = New System.Windows.Forms.CheckBox
        Me.chkIncludeCampaign = New System.Windows.Forms.CheckBox
        Me.MiserAutoHeightLabel5 = New MiserAutoHeightLabel
        Me.pnlBookToBuild = New System.Windows.Forms.Panel
        Me.btnChangeBook = New System.Windows.Forms.Button
        Me.lblBookName = New System.Windows.Forms.Label
        Me.lblBookLabel = New MiserAutoHeightLabel
        Me.pnlActions = New System.Windows.Forms.Panel
        Me.pnlButton = New System.Windows.Forms.Panel
        Me.btnSaveLibrary = New System.Windows.Forms.Button
        Me.btnSaveBook = New System.Windows.Forms.Button
        Me.MiserAutoHeightLabel4 = New MiserAutoHeightLabel
        Me.pnlContainer = New System.Windows.Forms.Panel
        Me.btnChangeLib = New System.Windows.Forms.Button
        Me.lblLibName = New System.Windows.Forms.Label
        Me.lblLibraryLabel = New MiserAutoHeightLabel
        Me.blockExplainer = New MiserOptionsBlock
        Me.MiserWarningLabel2 = New MiserWarningLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.MiserWarningLabel1 = New MiserWarningLabel
        Me.chkExplainer = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlContent.SuspendLayout()
        CType(Me.tabTabs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTabs.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Splitter.Panel1.SuspendLayout()
        Me.Splitter.Panel2.SuspendLayout()
        Me.Splitter.SuspendLayout()
        Me.pnlBackground.SuspendLayout()
        Me.panelLibraryButtons.SuspendLayout()
        Me.panelLibraryHeader.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlCats.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.C1DockingTabPage3.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.blockDefaultCharCampaign.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.blockDefaultCharRules.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.pnlErrors.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.pnlBookToBuild.SuspendLayout()
        Me.pnlActions.SuspendLayout()
        Me.pnlButton.SuspendLayout()
        Me.pnlContainer.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.tabTabs)
        Me.pnlContent.Controls.Add(Me.pnlBookToBuild)
        Me.pnlContent.Controls.Add(Me.lblBookLabel)
        Me.pnlContent.Controls.Add(Me.pnlActions)
        Me.pnlContent.Controls.Add(Me.pnlContainer)
        Me.pnlContent.Controls.Add(Me.lblLibraryLabel)
        Me.pnlContent.Controls.Add(Me.blockExplainer)
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(12, 12)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(621, 815)
        Me.pnlContent.TabIndex = 1
        '
        'tabTabs
        '
        Me.tabTabs.Controls.Add(Me.C1DockingTabPage1)
        Me.tabTabs.Controls.Add(Me.C1DockingTabPage2)
        Me.tabTabs.Controls.Add(Me.C1DockingTabPage3)
        Me.tabTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabTabs.Location = New System.Drawing.Point(0, 337)
        Me.tabTabs.Name = "tabTabs"
        Me.tabTabs.Size = New System.Drawing.Size(621, 410)
        Me.tabTabs.TabIndex = 46
        Me.tabTabs.TabsSpacing = 5
        Me.tabTabs.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.tabTabs.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.Panel1)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(619, 385)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Traits"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Splitter)
        Me.Panel1.Controls.Add(Me.pnlCats)
        Me.Panel1.Controls.Add(Me.MiserAutoHeightLabel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(619, 385)
        Me.Panel1.TabIndex = 8
        '
        'Splitter
        '
        Me.Splitter.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Splitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Splitter.Location = New System.Drawing.Point(0, 145)
        Me.Splitter.Name = "Splitter"
        '
        'Splitter.Panel1
        '
        Me.Splitter.Panel1.Controls.Add(Me.pnlBackground)
        '
        'Splitter.Panel2
        '
        Me.Splitter.Panel2.Controls.Add(Me.Panel2)
        Me.Splitter.Size = New System.Drawing.Size(619, 240)
        Me.Splitter.SplitterDistance = 346
        Me.Splitter.TabIndex = 22
        '
        'pnlBackground
        '
        Me.pnlBackground.Controls.Add(Me.lstBox)
        Me.pnlBackground.Controls.Add(Me.panelLibraryButtons)
        Me.pnlBackground.Controls.Add(Me.panelLibraryHeader)
        Me.pnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New System.Drawing.Size(346, 240)
        Me.pnlBackground.TabIndex = 6
        '
        'lstBox
        '
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(0, 26)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBox.Size = New System.Drawing.Size(346, 174)
        Me.lstBox.TabIndex = 14
        '
        'panelLibraryButtons
        '
        Me.panelLibraryButtons.AutoSize = True
        Me.panelLibraryButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panelLibraryButtons.Controls.Add(Me.btnDeleteTraits)
        Me.panelLibraryButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelLibraryButtons.Location = New System.Drawing.Point(0, 200)
        Me.panelLibraryButtons.Name = "panelLibraryButtons"
        Me.panelLibraryButtons.Size = New System.Drawing.Size(346, 40)
        Me.panelLibraryButtons.TabIndex = 16
        '
        'btnDeleteTraits
        '
        Me.btnDeleteTraits.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDeleteTraits.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDeleteTraits.Location = New System.Drawing.Point(0, 0)
        Me.btnDeleteTraits.Name = "btnDeleteTraits"
        Me.btnDeleteTraits.Size = New System.Drawing.Size(346, 40)
        Me.btnDeleteTraits.TabIndex = 9
        Me.btnDeleteTraits.Text = "Delete"
        Me.btnDeleteTraits.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteTraits.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteTraits.UseVisualStyleBackColor = True
        '
        'panelLibraryHeader
        '
        Me.panelLibraryHeader.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panelLibraryHeader.Controls.Add(Me.labelLibraryHeaderCaption)
        Me.panelLibraryHeader.Controls.Add(Me.labelLibraryHeaderImage)
        Me.panelLibraryHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelLibraryHeader.Location = New System.Drawing.Point(0, 0)
        Me.panelLibraryHeader.Name = "panelLibraryHeader"
        Me.panelLibraryHeader.Size = New System.Drawing.Size(346, 26)
        Me.panelLibraryHeader.TabIndex = 11
        '
        'labelLibraryHeaderCaption
        '
        Me.labelLibraryHeaderCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelLibraryHeaderCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLibraryHeaderCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labelLibraryHeaderCaption.ImageIndex = 0
        Me.labelLibraryHeaderCaption.Location = New System.Drawing.Point(30, 0)
        Me.labelLibraryHeaderCaption.Name = "labelLibraryHeaderCaption"
        Me.labelLibraryHeaderCaption.Size = New System.Drawing.Size(316, 26)
        Me.labelLibraryHeaderCaption.TabIndex = 8
        Me.labelLibraryHeaderCaption.Text = "Library"
        Me.labelLibraryHeaderCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelLibraryHeaderImage
        '
        Me.labelLibraryHeaderImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.labelLibraryHeaderImage.Image = My.Resources.Resources.alpha_24_books
        Me.labelLibraryHeaderImage.Location = New System.Drawing.Point(0, 0)
        Me.labelLibraryHeaderImage.Name = "labelLibraryHeaderImage"
        Me.labelLibraryHeaderImage.Size = New System.Drawing.Size(30, 26)
        Me.labelLibraryHeaderImage.TabIndex = 9
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lstDeleted)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(269, 240)
        Me.Panel2.TabIndex = 7
        '
        'lstDeleted
        '
        Me.lstDeleted.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDeleted.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstDeleted.IntegralHeight = False
        Me.lstDeleted.Location = New System.Drawing.Point(0, 26)
        Me.lstDeleted.Name = "lstDeleted"
        Me.lstDeleted.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDeleted.Size = New System.Drawing.Size(269, 174)
        Me.lstDeleted.TabIndex = 14
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel3.Controls.Add(Me.btnRestoreTraits)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 200)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(269, 40)
        Me.Panel3.TabIndex = 16
        '
        'btnRestoreTraits
        '
        Me.btnRestoreTraits.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRestoreTraits.Image = My.Resources.Resources.alpha_16_books
        Me.btnRestoreTraits.Location = New System.Drawing.Point(0, 0)
        Me.btnRestoreTraits.Name = "btnRestoreTraits"
        Me.btnRestoreTraits.Size = New System.Drawing.Size(269, 40)
        Me.btnRestoreTraits.TabIndex = 9
        Me.btnRestoreTraits.Text = "Restore"
        Me.btnRestoreTraits.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRestoreTraits.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRestoreTraits.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(269, 26)
        Me.Panel4.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.ImageIndex = 0
        Me.Label1.Location = New System.Drawing.Point(30, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(239, 26)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Deleted Traits"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Image = My.Resources.Resources.alpha_24_delete
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 26)
        Me.Label2.TabIndex = 9
        '
        'pnlCats
        '
        Me.pnlCats.AutoSize = True
        Me.pnlCats.Controls.Add(Me.pnlFilter)
        Me.pnlCats.Controls.Add(Me.cmbCats)
        Me.pnlCats.Controls.Add(Me.cmbTraits)
        Me.pnlCats.Controls.Add(Me.MiserAutoHeightLabel1)
        Me.pnlCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCats.Location = New System.Drawing.Point(0, 22)
        Me.pnlCats.Name = "pnlCats"
        Me.pnlCats.Size = New System.Drawing.Size(619, 123)
        Me.pnlCats.TabIndex = 9
        '
        'pnlFilter
        '
        Me.pnlFilter.AutoSize = True
        Me.pnlFilter.Controls.Add(Me.txtFilter)
        Me.pnlFilter.Controls.Add(Me.Label7)
        Me.pnlFilter.Controls.Add(Me.btnFilter)
        Me.pnlFilter.Controls.Add(Me.btnFilterClear)
        Me.pnlFilter.Controls.Add(Me.MiserAutoHeightLabel6)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFilter.Location = New System.Drawing.Point(0, 64)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(619, 59)
        Me.pnlFilter.TabIndex = 20
        '
        'txtFilter
        '
        Me.txtFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFilter.Location = New System.Drawing.Point(0, 13)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(469, 20)
        Me.txtFilter.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Filter"
        '
        'btnFilter
        '
        Me.btnFilter.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFilter.Image = My.Resources.Resources.alpha_16_tick
        Me.btnFilter.Location = New System.Drawing.Point(469, 0)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(75, 33)
        Me.btnFilter.TabIndex = 1
        Me.btnFilter.Text = "Apply"
        Me.btnFilter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFilter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFilter.UseVisualStyleBackColor = True
        '
        'btnFilterClear
        '
        Me.btnFilterClear.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFilterClear.Image = My.Resources.Resources.alpha_16_delete
        Me.btnFilterClear.Location = New System.Drawing.Point(544, 0)
        Me.btnFilterClear.Name = "btnFilterClear"
        Me.btnFilterClear.Size = New System.Drawing.Size(75, 33)
        Me.btnFilterClear.TabIndex = 3
        Me.btnFilterClear.Text = "Clear"
        Me.btnFilterClear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFilterClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFilterClear.UseVisualStyleBackColor = True
        '
        'MiserAutoHeightLabel6
        '
        Me.MiserAutoHeightLabel6.BackColor = System.Drawing.SystemColors.Info
        Me.MiserAutoHeightLabel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MiserAutoHeightLabel6.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserAutoHeightLabel6.Location = New System.Drawing.Point(0, 33)
        Me.MiserAutoHeightLabel6.Name = "MiserAutoHeightLabel6"
        Me.MiserAutoHeightLabel6.Size = New System.Drawing.Size(619, 26)
        Me.MiserAutoHeightLabel6.TabIndex = 5
        Me.MiserAutoHeightLabel6.Text = resources.GetString("MiserAutoHeightLabel6.Text")
        '
        'cmbCats
        '
        Me.cmbCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCats.FormattingEnabled = True
        Me.cmbCats.Location = New System.Drawing.Point(0, 43)
        Me.cmbCats.Name = "cmbCats"
        Me.cmbCats.Size = New System.Drawing.Size(619, 21)
        Me.cmbCats.TabIndex = 17
        '
        'cmbTraits
        '
        Me.cmbTraits.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbTraits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTraits.FormattingEnabled = True
        Me.cmbTraits.Items.AddRange(New Object() {"Cultural Familiarities", "Languages", "Advantages", "Perks", "Disadvantages", "Quirks", "Skills", "Spells", "Templates", "Equipment"})
        Me.cmbTraits.Location = New System.Drawing.Point(0, 22)
        Me.cmbTraits.Name = "cmbTraits"
        Me.cmbTraits.Size = New System.Drawing.Size(619, 21)
        Me.cmbTraits.TabIndex = 16
        '
        'MiserAutoHeightLabel1
        '
        Me.MiserAutoHeightLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel1.Location = New System.Drawing.Point(0, 0)
        Me.MiserAutoHeightLabel1.Name = "MiserAutoHeightLabel1"
        Me.MiserAutoHeightLabel1.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.MiserAutoHeightLabel1.Size = New System.Drawing.Size(619, 22)
        Me.MiserAutoHeightLabel1.TabIndex = 19
        Me.MiserAutoHeightLabel1.Text = "Select the trait type and category to view."
        '
        'MiserAutoHeightLabel2
        '
        Me.MiserAutoHeightLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel2.Location = New System.Drawing.Point(0, 0)
        Me.MiserAutoHeightLabel2.Name = "MiserAutoHeightLabel2"
        Me.MiserAutoHeightLabel2.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.MiserAutoHeightLabel2.Size = New System.Drawing.Size(619, 22)
        Me.MiserAutoHeightLabel2.TabIndex = 21
        Me.MiserAutoHeightLabel2.Text = "Remove unwanted traits."
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.Panel5)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(619, 385)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.TabVisible = False
        Me.C1DockingTabPage2.Text = "Modifiers"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.SplitContainer1)
        Me.Panel5.Controls.Add(Me.MiserAutoHeightLabel7)
        Me.Panel5.Controls.Add(Me.Panel12)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(619, 385)
        Me.Panel5.TabIndex = 9
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 65)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel6)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel9)
        Me.SplitContainer1.Size = New System.Drawing.Size(619, 320)
        Me.SplitContainer1.SplitterDistance = 346
        Me.SplitContainer1.TabIndex = 22
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lstBoxMods)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Controls.Add(Me.Panel8)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(346, 320)
        Me.Panel6.TabIndex = 6
        '
        'lstBoxMods
        '
        Me.lstBoxMods.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBoxMods.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstBoxMods.IntegralHeight = False
        Me.lstBoxMods.Location = New System.Drawing.Point(0, 26)
        Me.lstBoxMods.Name = "lstBoxMods"
        Me.lstBoxMods.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBoxMods.Size = New System.Drawing.Size(346, 254)
        Me.lstBoxMods.TabIndex = 14
        '
        'Panel7
        '
        Me.Panel7.AutoSize = True
        Me.Panel7.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel7.Controls.Add(Me.btnDeleteMods)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(0, 280)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(346, 40)
        Me.Panel7.TabIndex = 16
        '
        'btnDeleteMods
        '
        Me.btnDeleteMods.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDeleteMods.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDeleteMods.Location = New System.Drawing.Point(0, 0)
        Me.btnDeleteMods.Name = "btnDeleteMods"
        Me.btnDeleteMods.Size = New System.Drawing.Size(346, 40)
        Me.btnDeleteMods.TabIndex = 9
        Me.btnDeleteMods.Text = "Delete"
        Me.btnDeleteMods.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteMods.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteMods.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel8.Controls.Add(Me.Label8)
        Me.Panel8.Controls.Add(Me.Label9)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(346, 26)
        Me.Panel8.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.ImageIndex = 0
        Me.Label8.Location = New System.Drawing.Point(30, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(316, 26)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Library"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label9.Image = My.Resources.Resources.alpha_24_books
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(30, 26)
        Me.Label9.TabIndex = 9
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.lstDeletedMods)
        Me.Panel9.Controls.Add(Me.Panel10)
        Me.Panel9.Controls.Add(Me.Panel11)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(269, 320)
        Me.Panel9.TabIndex = 7
        '
        'lstDeletedMods
        '
        Me.lstDeletedMods.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDeletedMods.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstDeletedMods.IntegralHeight = False
        Me.lstDeletedMods.Location = New System.Drawing.Point(0, 26)
        Me.lstDeletedMods.Name = "lstDeletedMods"
        Me.lstDeletedMods.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDeletedMods.Size = New System.Drawing.Size(269, 254)
        Me.lstDeletedMods.TabIndex = 14
        '
        'Panel10
        '
        Me.Panel10.AutoSize = True
        Me.Panel10.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel10.Controls.Add(Me.btnRestoreMods)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel10.Location = New System.Drawing.Point(0, 280)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(269, 40)
        Me.Panel10.TabIndex = 16
        '
        'btnRestoreMods
        '
        Me.btnRestoreMods.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRestoreMods.Image = My.Resources.Resources.alpha_16_books
        Me.btnRestoreMods.Location = New System.Drawing.Point(0, 0)
        Me.btnRestoreMods.Name = "btnRestoreMods"
        Me.btnRestoreMods.Size = New System.Drawing.Size(269, 40)
        Me.btnRestoreMods.TabIndex = 9
        Me.btnRestoreMods.Text = "Restore"
        Me.btnRestoreMods.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRestoreMods.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRestoreMods.UseVisualStyleBackColor = True
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel11.Controls.Add(Me.Label10)
        Me.Panel11.Controls.Add(Me.Label11)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(269, 26)
        Me.Panel11.TabIndex = 11
        '
        'Label10
        '
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label10.ImageIndex = 0
        Me.Label10.Location = New System.Drawing.Point(30, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(239, 26)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Deleted Modifiers"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11.Image = My.Resources.Resources.alpha_24_delete
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 26)
        Me.Label11.TabIndex = 9
        '
        'MiserAutoHeightLabel7
        '
        Me.MiserAutoHeightLabel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel7.Location = New System.Drawing.Point(0, 43)
        Me.MiserAutoHeightLabel7.Name = "MiserAutoHeightLabel7"
        Me.MiserAutoHeightLabel7.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.MiserAutoHeightLabel7.Size = New System.Drawing.Size(619, 22)
        Me.MiserAutoHeightLabel7.TabIndex = 21
        Me.MiserAutoHeightLabel7.Text = "Remove unwanted modifiers."
        '
        'Panel12
        '
        Me.Panel12.AutoSize = True
        Me.Panel12.Controls.Add(Me.cmbModCats)
        Me.Panel12.Controls.Add(Me.MiserAutoHeightLabel9)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(619, 43)
        Me.Panel12.TabIndex = 9
        '
        'cmbModCats
        '
        Me.cmbModCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbModCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModCats.FormattingEnabled = True
        Me.cmbModCats.Location = New System.Drawing.Point(0, 22)
        Me.cmbModCats.Name = "cmbModCats"
        Me.cmbModCats.Size = New System.Drawing.Size(619, 21)
        Me.cmbModCats.TabIndex = 17
        '
        'MiserAutoHeightLabel9
        '
        Me.MiserAutoHeightLabel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel9.Location = New System.Drawing.Point(0, 0)
        Me.MiserAutoHeightLabel9.Name = "MiserAutoHeightLabel9"
        Me.MiserAutoHeightLabel9.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.MiserAutoHeightLabel9.Size = New System.Drawing.Size(619, 22)
        Me.MiserAutoHeightLabel9.TabIndex = 19
        Me.MiserAutoHeightLabel9.Text = "Select the modifier group to view."
        '
        'C1DockingTabPage3
        '
        Me.C1DockingTabPage3.Controls.Add(Me.FlowLayoutPanel1)
        Me.C1DockingTabPage3.Controls.Add(Me.pnlErrors)
        Me.C1DockingTabPage3.Controls.Add(Me.Panel19)
        Me.C1DockingTabPage3.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage3.Name = "C1DockingTabPage3"
        Me.C1DockingTabPage3.Size = New System.Drawing.Size(619, 385)
        Me.C1DockingTabPage3.TabIndex = 2
        Me.C1DockingTabPage3.Text = "Settings"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.Controls.Add(Me.blockDefaultCharCampaign)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockDefaultCharRules)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 69)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(619, 268)
        Me.FlowLayoutPanel1.TabIndex = 21
        '
        'blockDefaultCharCampaign
        '
        Me.blockDefaultCharCampaign.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharCampaign.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel17)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel13)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel14)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel15)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel16)
        Me.blockDefaultCharCampaign.Controls.Add(Me.chkHasDisadLimit)
        Me.blockDefaultCharCampaign.Controls.Add(Me.chkHasQuirkLimit)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Label19)
        Me.blockDefaultCharCampaign.Image = Nothing
        Me.blockDefaultCharCampaign.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDefaultCharCampaign.Location = New System.Drawing.Point(3, 3)
        Me.blockDefaultCharCampaign.Name = "blockDefaultCharCampaign"
        Me.blockDefaultCharCampaign.Prompt = "Default campaign settings for new characters."
        Me.blockDefaultCharCampaign.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockDefaultCharCampaign.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultCharCampaign.ScaleImage = False
        Me.blockDefaultCharCampaign.ShowImage = False
        Me.blockDefaultCharCampaign.Size = New System.Drawing.Size(406, 259)
        Me.blockDefaultCharCampaign.SubduedTitle = True
        Me.blockDefaultCharCampaign.TabIndex = 2
        Me.blockDefaultCharCampaign.Title = "Campaign"
        Me.blockDefaultCharCampaign.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharCampaign.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Label12)
        Me.Panel17.Controls.Add(Me.txtCampaignName)
        Me.Panel17.Location = New System.Drawing.Point(9, 49)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(388, 21)
        Me.Panel17.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label12.Location = New System.Drawing.Point(0, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label12.Size = New System.Drawing.Size(160, 21)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Campaign Name"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCampaignName
        '
        Me.txtCampaignName.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtCampaignName.Location = New System.Drawing.Point(160, 0)
        Me.txtCampaignName.Name = "txtCampaignName"
        Me.txtCampaignName.Size = New System.Drawing.Size(228, 20)
        Me.txtCampaignName.TabIndex = 0
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.Label23)
        Me.Panel13.Controls.Add(Me.txtTL)
        Me.Panel13.Location = New System.Drawing.Point(9, 76)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(388, 21)
        Me.Panel13.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label23.Location = New System.Drawing.Point(66, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label23.Size = New System.Drawing.Size(322, 21)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Tech Level"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTL
        '
        Me.txtTL.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtTL.Location = New System.Drawing.Point(0, 0)
        Me.txtTL.Name = "txtTL"
        Me.txtTL.Size = New System.Drawing.Size(66, 20)
        Me.txtTL.TabIndex = 0
        Me.txtTL.Text = "3"
        Me.txtTL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Label21)
        Me.Panel14.Controls.Add(Me.txtBasePoints)
        Me.Panel14.Location = New System.Drawing.Point(9, 103)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(388, 21)
        Me.Panel14.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label21.Location = New System.Drawing.Point(66, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label21.Size = New System.Drawing.Size(322, 21)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Base Points"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBasePoints
        '
        Me.txtBasePoints.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtBasePoints.Location = New System.Drawing.Point(0, 0)
        Me.txtBasePoints.Name = "txtBasePoints"
        Me.txtBasePoints.Size = New System.Drawing.Size(66, 20)
        Me.txtBasePoints.TabIndex = 0
        Me.txtBasePoints.Text = "300"
        Me.txtBasePoints.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.lblDisadLimit)
        Me.Panel15.Controls.Add(Me.txtDisadLimit)
        Me.Panel15.Location = New System.Drawing.Point(9, 130)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(388, 21)
        Me.Panel15.TabIndex = 2
        '
        'lblDisadLimit
        '
        Me.lblDisadLimit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDisadLimit.Location = New System.Drawing.Point(66, 0)
        Me.lblDisadLimit.Name = "lblDisadLimit"
        Me.lblDisadLimit.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblDisadLimit.Size = New System.Drawing.Size(322, 21)
        Me.lblDisadLimit.TabIndex = 1
        Me.lblDisadLimit.Text = "Disadvantage Limit"
        Me.lblDisadLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDisadLimit
        '
        Me.txtDisadLimit.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtDisadLimit.Location = New System.Drawing.Point(0, 0)
        Me.txtDisadLimit.Name = "txtDisadLimit"
        Me.txtDisadLimit.Size = New System.Drawing.Size(66, 20)
        Me.txtDisadLimit.TabIndex = 0
        Me.txtDisadLimit.Text = "-150"
        Me.txtDisadLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.lblQuirkLimit)
        Me.Panel16.Controls.Add(Me.txtQuirkLimit)
        Me.Panel16.Location = New System.Drawing.Point(9, 157)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(388, 21)
        Me.Panel16.TabIndex = 3
        '
        'lblQuirkLimit
        '
        Me.lblQuirkLimit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQuirkLimit.Location = New System.Drawing.Point(66, 0)
        Me.lblQuirkLimit.Name = "lblQuirkLimit"
        Me.lblQuirkLimit.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblQuirkLimit.Size = New System.Drawing.Size(322, 21)
        Me.lblQuirkLimit.TabIndex = 1
        Me.lblQuirkLimit.Text = "Quirk Limit"
        Me.lblQuirkLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtQuirkLimit
        '
        Me.txtQuirkLimit.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtQuirkLimit.Location = New System.Drawing.Point(0, 0)
        Me.txtQuirkLimit.Name = "txtQuirkLimit"
        Me.txtQuirkLimit.Size = New System.Drawing.Size(66, 20)
        Me.txtQuirkLimit.TabIndex = 0
        Me.txtQuirkLimit.Text = "-5"
        Me.txtQuirkLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkHasDisadLimit
        '
        Me.chkHasDisadLimit.AutoSize = True
        Me.chkHasDisadLimit.Checked = True
        Me.chkHasDisadLimit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHasDisadLimit.Location = New System.Drawing.Point(9, 184)
        Me.chkHasDisadLimit.Name = "chkHasDisadLimit"
        Me.chkHasDisadLimit.Size = New System.Drawing.Size(143, 17)
        Me.chkHasDisadLimit.TabIndex = 4
        Me.chkHasDisadLimit.Text = "Has a Disadvantage limit"
        Me.chkHasDisadLimit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasDisadLimit.UseVisualStyleBackColor = True
        '
        'chkHasQuirkLimit
        '
        Me.chkHasQuirkLimit.AutoSize = True
        Me.chkHasQuirkLimit.Checked = True
        Me.chkHasQuirkLimit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHasQuirkLimit.Location = New System.Drawing.Point(9, 207)
        Me.chkHasQuirkLimit.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkHasQuirkLimit.Name = "chkHasQuirkLimit"
        Me.chkHasQuirkLimit.Size = New System.Drawing.Size(102, 17)
        Me.chkHasQuirkLimit.TabIndex = 5
        Me.chkHasQuirkLimit.Text = "Has a Quirk limit"
        Me.chkHasQuirkLimit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasQuirkLimit.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.SystemColors.Info
        Me.Label19.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label19.Location = New System.Drawing.Point(9, 224)
        Me.Label19.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label19.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label19.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(388, 26)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "Quirks are included in the Disadvantage Limit, but many GMs also want to limit ho" & _
            "w many Quirks are taken by characters. This setting reflects that."
        '
        'blockDefaultCharRules
        '
        Me.blockDefaultCharRules.BoxColor = System.Drawing.Color.Orange
        Me.blockDefaultCharRules.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultCharRules.Controls.Add(Me.UsrWarningLabel6)
        Me.blockDefaultCharRules.Controls.Add(Me.Panel18)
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
        Me.blockDefaultCharRules.Location = New System.Drawing.Point(3, 268)
        Me.blockDefaultCharRules.Name = "blockDefaultCharRules"
        Me.blockDefaultCharRules.Prompt = "Default rules settings for new characters."
        Me.blockDefaultCharRules.PromptBackColor = System.Drawing.Color.NavajoWhite
        Me.blockDefaultCharRules.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultCharRules.ScaleImage = False
        Me.blockDefaultCharRules.ShowImage = False
        Me.blockDefaultCharRules.Size = New System.Drawing.Size(406, 505)
        Me.blockDefaultCharRules.SubduedTitle = True
        Me.blockDefaultCharRules.TabIndex = 3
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
        'Panel18
        '
        Me.Panel18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel18.Controls.Add(Me.Label26)
        Me.Panel18.Controls.Add(Me.txtRuleOf)
        Me.Panel18.Location = New System.Drawing.Point(9, 94)
        Me.Panel18.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(388, 21)
        Me.Panel18.TabIndex = 1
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
        Me.Label25.Text = "Percentage modifiers are applied in a multiplicative fashion rather than an addit" & _
            "ive one. See GURPS Powers for details."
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
            " the best one applies. See 'Limits on Effect' on p. B237. This option allows yo" & _
            "u to ignore that rule."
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
            " the best one applies. See 'Limits on Effect' on p. B237. This option allows yo" & _
            "u to ignore that rule."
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
        'pnlErrors
        '
        Me.pnlErrors.BackColor = System.Drawing.SystemColors.Control
        Me.pnlErrors.Controls.Add(Me.Errors)
        Me.pnlErrors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlErrors.Location = New System.Drawing.Point(0, 337)
        Me.pnlErrors.Name = "pnlErrors"
        Me.pnlErrors.Size = New System.Drawing.Size(619, 48)
        Me.pnlErrors.TabIndex = 40
        '
        'Errors
        '
        Me.Errors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Errors.Location = New System.Drawing.Point(4, 4)
        Me.Errors.Name = "Errors"
        Me.Errors.Size = New System.Drawing.Size(611, 41)
        Me.Errors.TabIndex = 12
        Me.Errors.Visible = False
        '
        'Panel19
        '
        Me.Panel19.AutoSize = True
        Me.Panel19.Controls.Add(Me.chkIncludeRules)
        Me.Panel19.Controls.Add(Me.chkIncludeCampaign)
        Me.Panel19.Controls.Add(Me.MiserAutoHeightLabel5)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(619, 69)
        Me.Panel19.TabIndex = 41
        '
        'chkIncludeRules
        '
        Me.chkIncludeRules.AutoSize = True
        Me.chkIncludeRules.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkIncludeRules.Location = New System.Drawing.Point(0, 52)
        Me.chkIncludeRules.Name = "chkIncludeRules"
        Me.chkIncludeRules.Size = New System.Drawing.Size(619, 17)
        Me.chkIncludeRules.TabIndex = 23
        Me.chkIncludeRules.Text = "Include Rules Settings"
        Me.chkIncludeRules.UseVisualStyleBackColor = True
        '
        'chkIncludeCampaign
        '
        Me.chkIncludeCampaign.AutoSize = True
        Me.chkIncludeCampaign.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkIncludeCampaign.Location = New System.Drawing.Point(0, 35)
        Me.chkIncludeCampaign.Name = "chkIncludeCampaign"
        Me.chkIncludeCampaign.Size = New System.Drawing.Size(619, 17)
        Me.chkIncludeCampaign.TabIndex = 22
        Me.chkIncludeCampaign.Text = "Include Campaign Settings"
        Me.chkIncludeCampaign.UseVisualStyleBackColor = True
        '
        'MiserAutoHeightLabel5
        '
        Me.MiserAutoHeightLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel5.Location = New System.Drawing.Point(0, 0)
        Me.MiserAutoHeightLabel5.Name = "MiserAutoHeightLabel5"
        Me.MiserAutoHeightLabel5.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.MiserAutoHeightLabel5.Size = New System.Drawing.Size(619, 35)
        Me.MiserAutoHeightLabel5.TabIndex = 21
        Me.MiserAutoHeightLabel5.Text = "Settings are usually included in a book only when they are intended to replace de" & _
            "fault settings. Check the type of settings that you want to include, and set the" & _
            "ir values below."
        '
        'pnlBookToBuild
        '
        Me.pnlBookToBuild.Controls.Add(Me.btnChangeBook)
        Me.pnlBookToBuild.Controls.Add(Me.lblBookName)
        Me.pnlBookToBuild.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBookToBuild.Location = New System.Drawing.Point(0, 302)
        Me.pnlBookToBuild.Name = "pnlBookToBuild"
        Me.pnlBookToBuild.Size = New System.Drawing.Size(621, 35)
        Me.pnlBookToBuild.TabIndex = 47
        '
        'btnChangeBook
        '
        Me.btnChangeBook.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeBook.Location = New System.Drawing.Point(543, 6)
        Me.btnChangeBook.Name = "btnChangeBook"
        Me.btnChangeBook.Size = New System.Drawing.Size(75, 23)
        Me.btnChangeBook.TabIndex = 10
        Me.btnChangeBook.Text = "Change..."
        Me.btnChangeBook.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnChangeBook.UseVisualStyleBackColor = True
        '
        'lblBookName
        '
        Me.lblBookName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBookName.BackColor = System.Drawing.SystemColors.Control
        Me.lblBookName.ForeColor = System.Drawing.Color.Red
        Me.lblBookName.Location = New System.Drawing.Point(3, 7)
        Me.lblBookName.Name = "lblBookName"
        Me.lblBookName.Size = New System.Drawing.Size(534, 21)
        Me.lblBookName.TabIndex = 9
        Me.lblBookName.Text = "You haven't saved your book or loaded an existing one."
        Me.lblBookName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBookLabel
        '
        Me.lblBookLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBookLabel.Location = New System.Drawing.Point(0, 283)
        Me.lblBookLabel.Name = "lblBookLabel"
        Me.lblBookLabel.Padding = New System.Windows.Forms.Padding(3)
        Me.lblBookLabel.Size = New System.Drawing.Size(621, 19)
        Me.lblBookLabel.TabIndex = 48
        Me.lblBookLabel.Text = "Your book"
        '
        'pnlActions
        '
        Me.pnlActions.AutoSize = True
        Me.pnlActions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlActions.Controls.Add(Me.pnlButton)
        Me.pnlActions.Controls.Add(Me.MiserAutoHeightLabel4)
        Me.pnlActions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlActions.Location = New System.Drawing.Point(0, 747)
        Me.pnlActions.Name = "pnlActions"
        Me.pnlActions.Size = New System.Drawing.Size(621, 68)
        Me.pnlActions.TabIndex = 22
        '
        'pnlButton
        '
        Me.pnlButton.AutoSize = True
        Me.pnlButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlButton.Controls.Add(Me.btnSaveLibrary)
        Me.pnlButton.Controls.Add(Me.btnSaveBook)
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButton.Location = New System.Drawing.Point(0, 22)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(621, 46)
        Me.pnlButton.TabIndex = 22
        '
        'btnSaveLibrary
        '
        Me.btnSaveLibrary.Image = My.Resources.Resources.alpha_24_books
        Me.btnSaveLibrary.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSaveLibrary.Location = New System.Drawing.Point(140, 3)
        Me.btnSaveLibrary.Name = "btnSaveLibrary"
        Me.btnSaveLibrary.Size = New System.Drawing.Size(131, 40)
        Me.btnSaveLibrary.TabIndex = 1
        Me.btnSaveLibrary.Text = "Create Library using Book..."
        Me.btnSaveLibrary.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveLibrary.UseVisualStyleBackColor = True
        '
        'btnSaveBook
        '
        Me.btnSaveBook.Image = My.Resources.Resources.alpha_24_user_book
        Me.btnSaveBook.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSaveBook.Location = New System.Drawing.Point(3, 3)
        Me.btnSaveBook.Name = "btnSaveBook"
        Me.btnSaveBook.Size = New System.Drawing.Size(131, 40)
        Me.btnSaveBook.TabIndex = 0
        Me.btnSaveBook.Text = "Save as Book..."
        Me.btnSaveBook.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveBook.UseVisualStyleBackColor = True
        '
        'MiserAutoHeightLabel4
        '
        Me.MiserAutoHeightLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel4.Location = New System.Drawing.Point(0, 0)
        Me.MiserAutoHeightLabel4.Name = "MiserAutoHeightLabel4"
        Me.MiserAutoHeightLabel4.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.MiserAutoHeightLabel4.Size = New System.Drawing.Size(621, 22)
        Me.MiserAutoHeightLabel4.TabIndex = 21
        Me.MiserAutoHeightLabel4.Text = "When finished, save this copy of the library as a custom book. You can also creat" & _
            "e a library based on just that book."
        '
        'pnlContainer
        '
        Me.pnlContainer.Controls.Add(Me.btnChangeLib)
        Me.pnlContainer.Controls.Add(Me.lblLibName)
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlContainer.Location = New System.Drawing.Point(0, 248)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(621, 35)
        Me.pnlContainer.TabIndex = 5
        '
        'btnChangeLib
        '
        Me.btnChangeLib.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeLib.Location = New System.Drawing.Point(543, 6)
        Me.btnChangeLib.Name = "btnChangeLib"
        Me.btnChangeLib.Size = New System.Drawing.Size(75, 23)
        Me.btnChangeLib.TabIndex = 10
        Me.btnChangeLib.Text = "Change..."
        Me.btnChangeLib.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnChangeLib.UseVisualStyleBackColor = True
        '
        'lblLibName
        '
        Me.lblLibName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLibName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLibName.ForeColor = System.Drawing.Color.Red
        Me.lblLibName.Location = New System.Drawing.Point(3, 7)
        Me.lblLibName.Name = "lblLibName"
        Me.lblLibName.Size = New System.Drawing.Size(534, 21)
        Me.lblLibName.TabIndex = 9
        Me.lblLibName.Text = "Please load a library to begin."
        Me.lblLibName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLibraryLabel
        '
        Me.lblLibraryLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLibraryLabel.Location = New System.Drawing.Point(0, 229)
        Me.lblLibraryLabel.Name = "lblLibraryLabel"
        Me.lblLibraryLabel.Padding = New System.Windows.Forms.Padding(3)
        Me.lblLibraryLabel.Size = New System.Drawing.Size(621, 19)
        Me.lblLibraryLabel.TabIndex = 21
        Me.lblLibraryLabel.Text = "Reference library"
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel2)
        Me.blockExplainer.Controls.Add(Me.Label3)
        Me.blockExplainer.Controls.Add(Me.Label4)
        Me.blockExplainer.Controls.Add(Me.Label5)
        Me.blockExplainer.Controls.Add(Me.Label6)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel1)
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
        Me.blockExplainer.Size = New System.Drawing.Size(621, 229)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 45
        Me.blockExplainer.Title = "Using This Window"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'MiserWarningLabel2
        '
        Me.MiserWarningLabel2.Image = My.Resources.Resources.alpha_24_user_book
        Me.MiserWarningLabel2.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel2.Location = New System.Drawing.Point(9, 23)
        Me.MiserWarningLabel2.Name = "MiserWarningLabel2"
        Me.MiserWarningLabel2.ScaleImage = False
        Me.MiserWarningLabel2.Size = New System.Drawing.Size(603, 24)
        Me.MiserWarningLabel2.TabIndex = 9
        Me.MiserWarningLabel2.Text = "Build a custom book for your campaign, using all the traits you want, and none of" & _
            " the ones you don't."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label3.Location = New System.Drawing.Point(9, 50)
        Me.Label3.MaximumSize = New System.Drawing.Size(603, 0)
        Me.Label3.MinimumSize = New System.Drawing.Size(603, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label3.Size = New System.Drawing.Size(603, 32)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label4.Location = New System.Drawing.Point(9, 82)
        Me.Label4.MaximumSize = New System.Drawing.Size(603, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(603, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(603, 19)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Delete all the traits that you no longer want."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label5.Location = New System.Drawing.Point(9, 101)
        Me.Label5.MaximumSize = New System.Drawing.Size(603, 0)
        Me.Label5.MinimumSize = New System.Drawing.Size(603, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label5.Size = New System.Drawing.Size(603, 19)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "When you've deleted all the traits you don't want any more, save the contents of " & _
            "the library as a custom book file (*.gdf)."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label6.Location = New System.Drawing.Point(9, 120)
        Me.Label6.MaximumSize = New System.Drawing.Size(603, 0)
        Me.Label6.MinimumSize = New System.Drawing.Size(603, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label6.Size = New System.Drawing.Size(603, 32)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.Image = My.Resources.Resources.alpha_24_information
        Me.MiserWarningLabel1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(9, 155)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(603, 39)
        Me.MiserWarningLabel1.TabIndex = 7
        Me.MiserWarningLabel1.Text = resources.GetString("MiserWarningLabel1.Text")
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 200)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(558, 833)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&Close"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmBuildBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 868)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBuildBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Build Campaign Book"
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        CType(Me.tabTabs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTabs.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Splitter.Panel1.ResumeLayout(False)
        Me.Splitter.Panel2.ResumeLayout(False)
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Splitter.ResumeLayout(False)
        Me.pnlBackground.ResumeLayout(False)
        Me.pnlBackground.PerformLayout()
        Me.panelLibraryButtons.ResumeLayout(False)
        Me.panelLibraryHeader.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnlCats.ResumeLayout(False)
        Me.pnlCats.PerformLayout()
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.C1DockingTabPage3.ResumeLayout(False)
        Me.C1DockingTabPage3.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.blockDefaultCharCampaign.ResumeLayout(False)
        Me.blockDefaultCharCampaign.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.blockDefaultCharRules.ResumeLayout(False)
        Me.blockDefaultCharRules.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.pnlErrors.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.pnlBookToBuild.ResumeLayout(False)
        Me.pnlActions.ResumeLayout(False)
        Me.pnlActions.PerformLayout()
        Me.pnlButton.ResumeLayout(False)
        Me.pnlContainer.ResumeLayout(False)
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
