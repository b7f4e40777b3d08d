Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.blockStartup = New GCA5.MiserOptionsBlock
        Me.optStartupEmpty = New System.Windows.Forms.RadioButton
        Me.optStartupPrevious = New System.Windows.Forms.RadioButton
        Me.optStartupNew = New System.Windows.Forms.RadioButton
        Me.blockCharacters = New GCA5.MiserOptionsBlock
        Me.chkAlwaysAskForLibraryOnNewCharacter = New System.Windows.Forms.CheckBox
        Me.Label67 = New System.Windows.Forms.Label
        Me.Panel35 = New System.Windows.Forms.Panel
        Me.txtMaxMRUSize = New System.Windows.Forms.TextBox
        Me.Label75 = New System.Windows.Forms.Label
        Me.chkVerboseTemplateProcessing = New System.Windows.Forms.CheckBox
        Me.Label95 = New System.Windows.Forms.Label
        Me.MiserOptionsBlock4 = New GCA5.MiserOptionsBlock
        Me.Panel31 = New System.Windows.Forms.Panel
        Me.Label58 = New System.Windows.Forms.Label
        Me.txtCheckForUpdatesPeriod = New System.Windows.Forms.TextBox
        Me.Label57 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.blockExplainers = New GCA5.MiserOptionsBlock
        Me.chkExplainHideLibrary = New System.Windows.Forms.CheckBox
        Me.chkExplainHideLibraryAdd = New System.Windows.Forms.CheckBox
        Me.chkExplainHideAdvancedEdit = New System.Windows.Forms.CheckBox
        Me.chkExplainHideLoadouts = New System.Windows.Forms.CheckBox
        Me.chkExplainHideTransforms = New System.Windows.Forms.CheckBox
        Me.chkExplainHideCombos = New System.Windows.Forms.CheckBox
        Me.chkExplainHideLayers = New System.Windows.Forms.CheckBox
        Me.chkExplainHideSelect = New System.Windows.Forms.CheckBox
        Me.chkExplainHideRandomCharacter = New System.Windows.Forms.CheckBox
        Me.chkExplainHidePartyLog = New System.Windows.Forms.CheckBox
        Me.chkExplainHideBuildCampaignBook = New System.Windows.Forms.CheckBox
        Me.chkExplainHideExport = New System.Windows.Forms.CheckBox
        Me.chkExplainHideConsole = New System.Windows.Forms.CheckBox
        Me.chkExplainHidePartyConsoleDesigner = New System.Windows.Forms.CheckBox
        Me.chkExplainHideResync = New System.Windows.Forms.CheckBox
        Me.chkExplainHideEditModes = New System.Windows.Forms.CheckBox
        Me.chkExplainHideProtectDoll = New System.Windows.Forms.CheckBox
        Me.chkExplainHideHitLocations = New System.Windows.Forms.CheckBox
        Me.chkExplainHideProtectOptions = New System.Windows.Forms.CheckBox
        Me.blockWindow = New GCA5.MiserOptionsBlock
        Me.Panel37 = New System.Windows.Forms.Panel
        Me.txtMinFontSize = New System.Windows.Forms.TextBox
        Me.Label74 = New System.Windows.Forms.Label
        Me.Label76 = New System.Windows.Forms.Label
        Me.chkShowAllSystemMods = New System.Windows.Forms.CheckBox
        Me.UsrWarningLabel3 = New GCA5.MiserWarningLabel
        Me.chkShowEnhancedMoveInMoveBox = New System.Windows.Forms.CheckBox
        Me.Label66 = New System.Windows.Forms.Label
        Me.chkAllowAutoTablet = New System.Windows.Forms.CheckBox
        Me.Label60 = New System.Windows.Forms.Label
        Me.chkAllowMultiRowTraitTabs = New System.Windows.Forms.CheckBox
        Me.Label69 = New System.Windows.Forms.Label
        Me.blockDisplay = New GCA5.MiserOptionsBlock
        Me.chkShowSystemTraitSymbols = New System.Windows.Forms.CheckBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.chkShowLibraryEQLC = New System.Windows.Forms.CheckBox
        Me.Label90 = New System.Windows.Forms.Label
        Me.chkShowEquipmentDisplayNameTL = New System.Windows.Forms.CheckBox
        Me.Label96 = New System.Windows.Forms.Label
        Me.chkAllowMultiLineTraitDisplay = New System.Windows.Forms.CheckBox
        Me.MiserWarningLabel2 = New GCA5.MiserWarningLabel
        Me.pnlHiddenTraitTranparency = New System.Windows.Forms.Panel
        Me.radTransparencyHeavy = New System.Windows.Forms.RadioButton
        Me.radTransparencyModerate = New System.Windows.Forms.RadioButton
        Me.radTransparencyMinor = New System.Windows.Forms.RadioButton
        Me.radTransparencyNone = New System.Windows.Forms.RadioButton
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label77 = New System.Windows.Forms.Label
        Me.pnlFormats = New System.Windows.Forms.Panel
        Me.Label89 = New System.Windows.Forms.Label
        Me.Label88 = New System.Windows.Forms.Label
        Me.chkApplyFormatsToLibraryLists = New System.Windows.Forms.CheckBox
        Me.Label79 = New System.Windows.Forms.Label
        Me.txtFormatDollars = New System.Windows.Forms.TextBox
        Me.chkFormatDollars = New System.Windows.Forms.CheckBox
        Me.chkFormatWeights = New System.Windows.Forms.CheckBox
        Me.txtFormatWeights = New System.Windows.Forms.TextBox
        Me.Label78 = New System.Windows.Forms.Label
        Me.pnlCatOverrideOnHighlight = New System.Windows.Forms.Panel
        Me.cmbHighlightCatOverride = New System.Windows.Forms.ComboBox
        Me.MiserAutoHeightLabel1 = New GCA5.MiserAutoHeightLabel
        Me.UsrOptionsBlock1 = New GCA5.MiserOptionsBlock
        Me.cmbChildrenSortOrder = New System.Windows.Forms.ComboBox
        Me.pnlChildrenSortOptions = New System.Windows.Forms.Panel
        Me.txtChildrenTagForSorting = New System.Windows.Forms.TextBox
        Me.radChildrenSortByTag = New System.Windows.Forms.RadioButton
        Me.chkChildrenGroupByType = New System.Windows.Forms.CheckBox
        Me.radChildrenSortByPoints = New System.Windows.Forms.RadioButton
        Me.radChildrenSortByName = New System.Windows.Forms.RadioButton
        Me.blockModifiers = New GCA5.MiserOptionsBlock
        Me.chkGroupTraitMods = New System.Windows.Forms.CheckBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.blockDupes = New GCA5.MiserOptionsBlock
        Me.MiserWarningLabel5 = New GCA5.MiserWarningLabel
        Me.chkRefuseCultures = New System.Windows.Forms.CheckBox
        Me.chkRefuseLanguages = New System.Windows.Forms.CheckBox
        Me.chkRefuseFeatures = New System.Windows.Forms.CheckBox
        Me.chkRefuseAds = New System.Windows.Forms.CheckBox
        Me.chkRefusePerks = New System.Windows.Forms.CheckBox
        Me.chkRefuseDisads = New System.Windows.Forms.CheckBox
        Me.chkRefuseQuirks = New System.Windows.Forms.CheckBox
        Me.chkRefuseSkills = New System.Windows.Forms.CheckBox
        Me.chkRefuseSpells = New System.Windows.Forms.CheckBox
        Me.chkRefuseEquipment = New System.Windows.Forms.CheckBox
        Me.chkRefuseTemplates = New System.Windows.Forms.CheckBox
        Me.blockLogging = New GCA5.MiserOptionsBlock
        Me.chkVerboseBookProcessing = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.chkTrackBookTouches = New System.Windows.Forms.CheckBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.MiserWarningLabel1 = New GCA5.MiserWarningLabel
        Me.blockPDFs = New GCA5.MiserOptionsBlock
        Me.Panel24 = New System.Windows.Forms.Panel
        Me.txtPDFApp = New System.Windows.Forms.TextBox
        Me.btnChangeLauncher = New System.Windows.Forms.Button
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Panel23 = New System.Windows.Forms.Panel
        Me.txtPDFArgs = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Panel22 = New System.Windows.Forms.Panel
        Me.Label44 = New System.Windows.Forms.Label
        Me.Panel25 = New System.Windows.Forms.Panel
        Me.btnPDFs = New System.Windows.Forms.Button
        Me.Label45 = New System.Windows.Forms.Label
        Me.Panel26 = New System.Windows.Forms.Panel
        Me.clrPDFLinkColor = New GCA5.MiserColorPickerDropDown
        Me.Label48 = New System.Windows.Forms.Label
        Me.chkPDFUnderlineLinks = New System.Windows.Forms.CheckBox
        Me.chkPDFBoldLinks = New System.Windows.Forms.CheckBox
        Me.chkPDFDoubleClick = New System.Windows.Forms.CheckBox
        Me.chkPDFNoHand = New System.Windows.Forms.CheckBox
        Me.blockFolders = New GCA5.MiserOptionsBlock
        Me.Panel33 = New System.Windows.Forms.Panel
        Me.Label62 = New System.Windows.Forms.Label
        Me.Panel34 = New System.Windows.Forms.Panel
        Me.btnFolders = New System.Windows.Forms.Button
        Me.blockExperimental = New GCA5.MiserOptionsBlock
        Me.chkFilterLibraryListingsByNeeds = New System.Windows.Forms.CheckBox
        Me.UsrWarningLabel4 = New GCA5.MiserWarningLabel
        Me.chkStorePortraits = New System.Windows.Forms.CheckBox
        Me.MiserWarningLabel4 = New GCA5.MiserWarningLabel
        Me.chkAllowMiniModes = New System.Windows.Forms.CheckBox
        Me.MiserWarningLabel6 = New GCA5.MiserWarningLabel
        Me.MiserWarningLabel7 = New GCA5.MiserWarningLabel
        Me.tabsItems = New C1.Win.C1Command.C1DockingTab
        Me.tabProgramOptions = New C1.Win.C1Command.C1DockingTabPage
        Me.tabDefaultChar = New C1.Win.C1Command.C1DockingTabPage
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel
        Me.blockExplainer = New GCA5.MiserOptionsBlock
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label50 = New System.Windows.Forms.Label
        Me.MiserOptionsBlock2 = New GCA5.MiserOptionsBlock
        Me.Panel21 = New System.Windows.Forms.Panel
        Me.txtDefaultPlayerName = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.blockDefaultCharSettings = New GCA5.MiserOptionsBlock
        Me.Panel20 = New System.Windows.Forms.Panel
        Me.chkdDefaultAltSheets = New System.Windows.Forms.CheckedListBox
        Me.cmbDefaultCharSheet = New System.Windows.Forms.ComboBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.blockDefaultExportSheets = New GCA5.MiserOptionsBlock
        Me.Panel28 = New System.Windows.Forms.Panel
        Me.chkdDefaultAltExportSheets = New System.Windows.Forms.CheckedListBox
        Me.cmbDefaultExportSheet = New System.Windows.Forms.ComboBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.blockDefaultCharCampaign = New GCA5.MiserOptionsBlock
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtTL = New System.Windows.Forms.TextBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtBasePoints = New System.Windows.Forms.TextBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.lblDisadLimit = New System.Windows.Forms.Label
        Me.txtDisadLimit = New System.Windows.Forms.TextBox
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.lblQuirkLimit = New System.Windows.Forms.Label
        Me.txtQuirkLimit = New System.Windows.Forms.TextBox
        Me.chkHasDisadLimit = New System.Windows.Forms.CheckBox
        Me.chkHasQuirkLimit = New System.Windows.Forms.CheckBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.blockDefaultCharActions = New GCA5.MiserOptionsBlock
        Me.chkCampaignOnNewChar = New System.Windows.Forms.CheckBox
        Me.chkNewCharSetUserOrdering = New System.Windows.Forms.CheckBox
        Me.UsrWarningLabel5 = New GCA5.MiserWarningLabel
        Me.blockSymbols = New GCA5.MiserOptionsBlock
        Me.chkShowCharacterTraitSymbols = New System.Windows.Forms.CheckBox
        Me.Label93 = New System.Windows.Forms.Label
        Me.chkFlagOverspentSkills = New System.Windows.Forms.CheckBox
        Me.Label80 = New System.Windows.Forms.Label
        Me.chkShowBreak = New System.Windows.Forms.CheckBox
        Me.Label82 = New System.Windows.Forms.Label
        Me.chkShowMalf = New System.Windows.Forms.CheckBox
        Me.Label83 = New System.Windows.Forms.Label
        Me.chkShowLC = New System.Windows.Forms.CheckBox
        Me.Label86 = New System.Windows.Forms.Label
        Me.chkApplyDBToActiveDefenses = New System.Windows.Forms.CheckBox
        Me.Label91 = New System.Windows.Forms.Label
        Me.blockLoadouts = New GCA5.MiserOptionsBlock
        Me.chkRenderNonLoadoutItemsInactive = New System.Windows.Forms.CheckBox
        Me.Label61 = New System.Windows.Forms.Label
        Me.chkGrayOutInactiveItems = New System.Windows.Forms.CheckBox
        Me.Label65 = New System.Windows.Forms.Label
        Me.chkIncludeUnassignedItemsInCurrentLoadout = New System.Windows.Forms.CheckBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.blockDefaultCharRules = New GCA5.MiserOptionsBlock
        Me.UsrWarningLabel6 = New GCA5.MiserWarningLabel
        Me.Panel3 = New System.Windows.Forms.Panel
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
        Me.tabCurChar = New C1.Win.C1Command.C1DockingTabPage
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.MiserOptionsBlock1 = New GCA5.MiserOptionsBlock
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkdAltSheets = New System.Windows.Forms.CheckedListBox
        Me.cmbCharSheet = New System.Windows.Forms.ComboBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.MiserOptionsBlock3 = New GCA5.MiserOptionsBlock
        Me.Panel29 = New System.Windows.Forms.Panel
        Me.chkdAltExportSheets = New System.Windows.Forms.CheckedListBox
        Me.cmbExportSheet = New System.Windows.Forms.ComboBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.Label55 = New System.Windows.Forms.Label
        Me.blockCurCharInteractions = New GCA5.MiserOptionsBlock
        Me.chkAllowUserTraitOrdering = New System.Windows.Forms.CheckBox
        Me.UsrWarningLabel2 = New GCA5.MiserWarningLabel
        Me.blockCurCharSymbols = New GCA5.MiserOptionsBlock
        Me.chkCharShowCharacterTraitSymbols = New System.Windows.Forms.CheckBox
        Me.Label94 = New System.Windows.Forms.Label
        Me.chkCharFlagOverspent = New System.Windows.Forms.CheckBox
        Me.Label81 = New System.Windows.Forms.Label
        Me.chkCharShowBreak = New System.Windows.Forms.CheckBox
        Me.Label84 = New System.Windows.Forms.Label
        Me.chkCharShowMalf = New System.Windows.Forms.CheckBox
        Me.Label85 = New System.Windows.Forms.Label
        Me.chkCharShowLC = New System.Windows.Forms.CheckBox
        Me.Label87 = New System.Windows.Forms.Label
        Me.chkCharApplyDBToActiveDefenses = New System.Windows.Forms.CheckBox
        Me.Label92 = New System.Windows.Forms.Label
        Me.blockCurCharLoadouts = New GCA5.MiserOptionsBlock
        Me.chkCharRenderNonLoadoutItemsInactive = New System.Windows.Forms.CheckBox
        Me.Label63 = New System.Windows.Forms.Label
        Me.chkCharGrayOutInactiveItems = New System.Windows.Forms.CheckBox
        Me.Label64 = New System.Windows.Forms.Label
        Me.chkCharIncludeUnassignedItemsInCurrentLoadout = New System.Windows.Forms.CheckBox
        Me.Label71 = New System.Windows.Forms.Label
        Me.blockCurCharRules = New GCA5.MiserOptionsBlock
        Me.UsrWarningLabel1 = New GCA5.MiserWarningLabel
        Me.Panel19 = New System.Windows.Forms.Panel
        Me.Label37 = New System.Windows.Forms.Label
        Me.txtCharRuleOf = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkCharGlobalRuleOf = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkCharUseDiceAddsConversion = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkCharModMultPercents = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkCharAllowNonIQOptSpecs = New System.Windows.Forms.CheckBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.chkCharAllowStackingDeflect = New System.Windows.Forms.CheckBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.chkCharAllowStackingFortify = New System.Windows.Forms.CheckBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.chkCharNoDefaultLevelDiscount = New System.Windows.Forms.CheckBox
        Me.Label72 = New System.Windows.Forms.Label
        Me.blockCurCharBoxNames = New GCA5.MiserOptionsBlock
        Me.Panel18 = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel17 = New System.Windows.Forms.Panel
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Panel32 = New System.Windows.Forms.Panel
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.Label68 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.blockTraitListGrouping = New GCA5.MiserOptionsBlock
        Me.MiserWarningLabel3 = New GCA5.MiserWarningLabel
        Me.pnlTraitListGrouping = New System.Windows.Forms.Panel
        Me.cmbGroupTraitTypes = New System.Windows.Forms.ComboBox
        Me.usrCharGroupingOptions = New GCA5.usrGroupingOptions
        Me.pnlReset = New System.Windows.Forms.Panel
        Me.btnReset = New System.Windows.Forms.Button
        Me.pnlChooseCurrentCharacter = New System.Windows.Forms.Panel
        Me.pnlChooseCharInterior = New System.Windows.Forms.Panel
        Me.pnlChooser = New System.Windows.Forms.Panel
        Me.lstChars = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblCharOptions = New GCA5.MiserAutoHeightLabel
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlErrors = New System.Windows.Forms.Panel
        Me.Errors = New GCA5.usrErrorLister
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.blockStartup.SuspendLayout()
        Me.blockCharacters.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.MiserOptionsBlock4.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.blockExplainers.SuspendLayout()
        Me.blockWindow.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.blockDisplay.SuspendLayout()
        Me.pnlHiddenTraitTranparency.SuspendLayout()
        Me.pnlFormats.SuspendLayout()
        Me.pnlCatOverrideOnHighlight.SuspendLayout()
        Me.UsrOptionsBlock1.SuspendLayout()
        Me.pnlChildrenSortOptions.SuspendLayout()
        Me.blockModifiers.SuspendLayout()
        Me.blockDupes.SuspendLayout()
        Me.blockLogging.SuspendLayout()
        Me.blockPDFs.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.blockFolders.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.blockExperimental.SuspendLayout()
        CType(Me.tabsItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabsItems.SuspendLayout()
        Me.tabProgramOptions.SuspendLayout()
        Me.tabDefaultChar.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.MiserOptionsBlock2.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.blockDefaultCharSettings.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.blockDefaultExportSheets.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.blockDefaultCharCampaign.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.blockDefaultCharActions.SuspendLayout()
        Me.blockSymbols.SuspendLayout()
        Me.blockLoadouts.SuspendLayout()
        Me.blockDefaultCharRules.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tabCurChar.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.MiserOptionsBlock1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.MiserOptionsBlock3.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.blockCurCharInteractions.SuspendLayout()
        Me.blockCurCharSymbols.SuspendLayout()
        Me.blockCurCharLoadouts.SuspendLayout()
        Me.blockCurCharRules.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.blockCurCharBoxNames.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.blockTraitListGrouping.SuspendLayout()
        Me.pnlTraitListGrouping.SuspendLayout()
        Me.pnlReset.SuspendLayout()
        Me.pnlChooseCurrentCharacter.SuspendLayout()
        Me.pnlChooseCharInterior.SuspendLayout()
        Me.pnlChooser.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlErrors.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.BackColor = System.Drawing.SystemColors.Window
        Me.FlowLayoutPanel1.Controls.Add(Me.blockStartup)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockCharacters)
        Me.FlowLayoutPanel1.Controls.Add(Me.MiserOptionsBlock4)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockExplainers)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockWindow)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockDisplay)
        Me.FlowLayoutPanel1.Controls.Add(Me.UsrOptionsBlock1)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockModifiers)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockDupes)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockLogging)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockPDFs)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockFolders)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockExperimental)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(2, 2)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(433, 426)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'blockStartup
        '
        Me.blockStartup.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockStartup.ContentBackColor = System.Drawing.Color.White
        Me.blockStartup.Controls.Add(Me.optStartupEmpty)
        Me.blockStartup.Controls.Add(Me.optStartupPrevious)
        Me.blockStartup.Controls.Add(Me.optStartupNew)
        Me.blockStartup.Image = Nothing
        Me.blockStartup.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockStartup.Location = New System.Drawing.Point(3, 3)
        Me.blockStartup.Name = "blockStartup"
        Me.blockStartup.Prompt = "When starting a new session, begin the session:"
        Me.blockStartup.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockStartup.PromptForeColor = System.Drawing.Color.Black
        Me.blockStartup.ScaleImage = False
        Me.blockStartup.ShowImage = False
        Me.blockStartup.Size = New System.Drawing.Size(406, 121)
        Me.blockStartup.SubduedTitle = True
        Me.blockStartup.TabIndex = 0
        Me.blockStartup.Title = "Startup"
        Me.blockStartup.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockStartup.TitleForeColor = System.Drawing.Color.Black
        '
        'optStartupEmpty
        '
        Me.optStartupEmpty.AutoSize = True
        Me.optStartupEmpty.Checked = True
        Me.optStartupEmpty.Location = New System.Drawing.Point(9, 49)
        Me.optStartupEmpty.Name = "optStartupEmpty"
        Me.optStartupEmpty.Size = New System.Drawing.Size(185, 17)
        Me.optStartupEmpty.TabIndex = 0
        Me.optStartupEmpty.TabStop = True
        Me.optStartupEmpty.Text = "Empty, with no characters loaded."
        Me.optStartupEmpty.UseVisualStyleBackColor = True
        '
        'optStartupPrevious
        '
        Me.optStartupPrevious.AutoSize = True
        Me.optStartupPrevious.Location = New System.Drawing.Point(9, 72)
        Me.optStartupPrevious.Name = "optStartupPrevious"
        Me.optStartupPrevious.Size = New System.Drawing.Size(297, 17)
        Me.optStartupPrevious.TabIndex = 1
        Me.optStartupPrevious.Text = "With the same characters loaded as the previous session."
        Me.optStartupPrevious.UseVisualStyleBackColor = True
        '
        'optStartupNew
        '
        Me.optStartupNew.AutoSize = True
        Me.optStartupNew.Location = New System.Drawing.Point(9, 95)
        Me.optStartupNew.Name = "optStartupNew"
        Me.optStartupNew.Size = New System.Drawing.Size(165, 17)
        Me.optStartupNew.TabIndex = 2
        Me.optStartupNew.Text = "With a new character loaded."
        Me.optStartupNew.UseVisualStyleBackColor = True
        '
        'blockCharacters
        '
        Me.blockCharacters.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockCharacters.ContentBackColor = System.Drawing.Color.White
        Me.blockCharacters.Controls.Add(Me.chkAlwaysAskForLibraryOnNewCharacter)
        Me.blockCharacters.Controls.Add(Me.Label67)
        Me.blockCharacters.Controls.Add(Me.Panel35)
        Me.blockCharacters.Controls.Add(Me.chkVerboseTemplateProcessing)
        Me.blockCharacters.Controls.Add(Me.Label95)
        Me.blockCharacters.Image = Nothing
        Me.blockCharacters.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockCharacters.Location = New System.Drawing.Point(3, 130)
        Me.blockCharacters.Name = "blockCharacters"
        Me.blockCharacters.Prompt = "When starting creating a new character:"
        Me.blockCharacters.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockCharacters.PromptForeColor = System.Drawing.Color.Black
        Me.blockCharacters.ScaleImage = False
        Me.blockCharacters.ShowImage = False
        Me.blockCharacters.Size = New System.Drawing.Size(406, 209)
        Me.blockCharacters.SubduedTitle = True
        Me.blockCharacters.TabIndex = 1
        Me.blockCharacters.Title = "Characters"
        Me.blockCharacters.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockCharacters.TitleForeColor = System.Drawing.Color.Black
        '
        'chkAlwaysAskForLibraryOnNewCharacter
        '
        Me.chkAlwaysAskForLibraryOnNewCharacter.AutoSize = True
        Me.chkAlwaysAskForLibraryOnNewCharacter.Location = New System.Drawing.Point(9, 49)
        Me.chkAlwaysAskForLibraryOnNewCharacter.Name = "chkAlwaysAskForLibraryOnNewCharacter"
        Me.chkAlwaysAskForLibraryOnNewCharacter.Size = New System.Drawing.Size(246, 17)
        Me.chkAlwaysAskForLibraryOnNewCharacter.TabIndex = 15
        Me.chkAlwaysAskForLibraryOnNewCharacter.Text = "Always require choosing the character's library."
        Me.chkAlwaysAskForLibraryOnNewCharacter.UseVisualStyleBackColor = True
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.BackColor = System.Drawing.SystemColors.Info
        Me.Label67.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label67.Location = New System.Drawing.Point(9, 69)
        Me.Label67.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label67.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label67.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(388, 39)
        Me.Label67.TabIndex = 16
        Me.Label67.Text = resources.GetString("Label67.Text")
        '
        'Panel35
        '
        Me.Panel35.Controls.Add(Me.txtMaxMRUSize)
        Me.Panel35.Controls.Add(Me.Label75)
        Me.Panel35.Location = New System.Drawing.Point(9, 114)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(388, 21)
        Me.Panel35.TabIndex = 17
        '
        'txtMaxMRUSize
        '
        Me.txtMaxMRUSize.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtMaxMRUSize.Location = New System.Drawing.Point(281, 0)
        Me.txtMaxMRUSize.MaxLength = 2
        Me.txtMaxMRUSize.Name = "txtMaxMRUSize"
        Me.txtMaxMRUSize.Size = New System.Drawing.Size(54, 20)
        Me.txtMaxMRUSize.TabIndex = 4
        Me.txtMaxMRUSize.Text = "0"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label75.Location = New System.Drawing.Point(0, 0)
        Me.Label75.Name = "Label75"
        Me.Label75.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label75.Size = New System.Drawing.Size(281, 16)
        Me.Label75.TabIndex = 3
        Me.Label75.Text = "Maximum number of files to keep in the Recent Files menu"
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkVerboseTemplateProcessing
        '
        Me.chkVerboseTemplateProcessing.AutoSize = True
        Me.chkVerboseTemplateProcessing.Location = New System.Drawing.Point(9, 141)
        Me.chkVerboseTemplateProcessing.Name = "chkVerboseTemplateProcessing"
        Me.chkVerboseTemplateProcessing.Size = New System.Drawing.Size(281, 17)
        Me.chkVerboseTemplateProcessing.TabIndex = 18
        Me.chkVerboseTemplateProcessing.Text = "Show all status messages when processing templates."
        Me.chkVerboseTemplateProcessing.UseVisualStyleBackColor = True
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.BackColor = System.Drawing.SystemColors.Info
        Me.Label95.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label95.Location = New System.Drawing.Point(9, 161)
        Me.Label95.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label95.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label95.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(388, 39)
        Me.Label95.TabIndex = 19
        Me.Label95.Text = resources.GetString("Label95.Text")
        '
        'MiserOptionsBlock4
        '
        Me.MiserOptionsBlock4.BoxColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock4.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock4.Controls.Add(Me.Panel31)
        Me.MiserOptionsBlock4.Controls.Add(Me.Label59)
        Me.MiserOptionsBlock4.Image = Nothing
        Me.MiserOptionsBlock4.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserOptionsBlock4.Location = New System.Drawing.Point(3, 345)
        Me.MiserOptionsBlock4.Name = "MiserOptionsBlock4"
        Me.MiserOptionsBlock4.Prompt = "When you start up GCA, it can access the Internet to check if a newer version is " & _
            "available."
        Me.MiserOptionsBlock4.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock4.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock4.ScaleImage = False
        Me.MiserOptionsBlock4.ShowImage = False
        Me.MiserOptionsBlock4.Size = New System.Drawing.Size(406, 107)
        Me.MiserOptionsBlock4.SubduedTitle = True
        Me.MiserOptionsBlock4.TabIndex = 2
        Me.MiserOptionsBlock4.Title = "Check for Updates"
        Me.MiserOptionsBlock4.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock4.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.Label58)
        Me.Panel31.Controls.Add(Me.txtCheckForUpdatesPeriod)
        Me.Panel31.Controls.Add(Me.Label57)
        Me.Panel31.Location = New System.Drawing.Point(9, 61)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(388, 21)
        Me.Panel31.TabIndex = 8
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label58.Location = New System.Drawing.Point(269, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label58.Size = New System.Drawing.Size(32, 16)
        Me.Label58.TabIndex = 5
        Me.Label58.Text = "days."
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCheckForUpdatesPeriod
        '
        Me.txtCheckForUpdatesPeriod.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtCheckForUpdatesPeriod.Location = New System.Drawing.Point(215, 0)
        Me.txtCheckForUpdatesPeriod.MaxLength = 3
        Me.txtCheckForUpdatesPeriod.Name = "txtCheckForUpdatesPeriod"
        Me.txtCheckForUpdatesPeriod.Size = New System.Drawing.Size(54, 20)
        Me.txtCheckForUpdatesPeriod.TabIndex = 4
        Me.txtCheckForUpdatesPeriod.Text = "0"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label57.Location = New System.Drawing.Point(0, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label57.Size = New System.Drawing.Size(215, 16)
        Me.Label57.TabIndex = 3
        Me.Label57.Text = "Check for updates no more often than every"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.BackColor = System.Drawing.SystemColors.Info
        Me.Label59.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label59.Location = New System.Drawing.Point(9, 85)
        Me.Label59.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label59.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label59.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(388, 13)
        Me.Label59.TabIndex = 10
        Me.Label59.Text = "Set this value to ""0"" to never check for updates."
        '
        'blockExplainers
        '
        Me.blockExplainers.BoxColor = System.Drawing.Color.Green
        Me.blockExplainers.ContentBackColor = System.Drawing.Color.White
        Me.blockExplainers.Controls.Add(Me.chkExplainHideLibrary)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideLibraryAdd)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideAdvancedEdit)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideLoadouts)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideTransforms)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideCombos)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideLayers)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideSelect)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideRandomCharacter)
        Me.blockExplainers.Controls.Add(Me.chkExplainHidePartyLog)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideBuildCampaignBook)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideExport)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideConsole)
        Me.blockExplainers.Controls.Add(Me.chkExplainHidePartyConsoleDesigner)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideResync)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideEditModes)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideProtectDoll)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideHitLocations)
        Me.blockExplainers.Controls.Add(Me.chkExplainHideProtectOptions)
        Me.blockExplainers.Image = Nothing
        Me.blockExplainers.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainers.Location = New System.Drawing.Point(3, 458)
        Me.blockExplainers.Name = "blockExplainers"
        Me.blockExplainers.Prompt = "Explainers are the panels that explain what a window, or part of a window, does. " & _
            "They can be hidden when you no longer need them. Check to hide them, uncheck to m" & _
            "ake them visible."
        Me.blockExplainers.PromptBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainers.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainers.ScaleImage = False
        Me.blockExplainers.ShowImage = False
        Me.blockExplainers.Size = New System.Drawing.Size(406, 514)
        Me.blockExplainers.SubduedTitle = True
        Me.blockExplainers.TabIndex = 3
        Me.blockExplainers.Title = "Explainers"
        Me.blockExplainers.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainers.TitleForeColor = System.Drawing.Color.White
        '
        'chkExplainHideLibrary
        '
        Me.chkExplainHideLibrary.AutoSize = True
        Me.chkExplainHideLibrary.Location = New System.Drawing.Point(9, 74)
        Me.chkExplainHideLibrary.Name = "chkExplainHideLibrary"
        Me.chkExplainHideLibrary.Size = New System.Drawing.Size(177, 17)
        Me.chkExplainHideLibrary.TabIndex = 0
        Me.chkExplainHideLibrary.Text = "Hide the Library panel explainer."
        Me.chkExplainHideLibrary.UseVisualStyleBackColor = True
        '
        'chkExplainHideLibraryAdd
        '
        Me.chkExplainHideLibraryAdd.AutoSize = True
        Me.chkExplainHideLibraryAdd.Location = New System.Drawing.Point(9, 97)
        Me.chkExplainHideLibraryAdd.Name = "chkExplainHideLibraryAdd"
        Me.chkExplainHideLibraryAdd.Size = New System.Drawing.Size(275, 17)
        Me.chkExplainHideLibraryAdd.TabIndex = 1
        Me.chkExplainHideLibraryAdd.Text = "Hide the Library panel Adding Traits button explainer."
        Me.chkExplainHideLibraryAdd.UseVisualStyleBackColor = True
        '
        'chkExplainHideAdvancedEdit
        '
        Me.chkExplainHideAdvancedEdit.AutoSize = True
        Me.chkExplainHideAdvancedEdit.Location = New System.Drawing.Point(9, 120)
        Me.chkExplainHideAdvancedEdit.Name = "chkExplainHideAdvancedEdit"
        Me.chkExplainHideAdvancedEdit.Size = New System.Drawing.Size(247, 17)
        Me.chkExplainHideAdvancedEdit.TabIndex = 2
        Me.chkExplainHideAdvancedEdit.Text = "Hide the Advanced Edit Traits dialog explainer."
        Me.chkExplainHideAdvancedEdit.UseVisualStyleBackColor = True
        '
        'chkExplainHideLoadouts
        '
        Me.chkExplainHideLoadouts.AutoSize = True
        Me.chkExplainHideLoadouts.Location = New System.Drawing.Point(9, 143)
        Me.chkExplainHideLoadouts.Name = "chkExplainHideLoadouts"
        Me.chkExplainHideLoadouts.Size = New System.Drawing.Size(232, 17)
        Me.chkExplainHideLoadouts.TabIndex = 3
        Me.chkExplainHideLoadouts.Text = "Hide the Loadout Manager dialog explainer."
        Me.chkExplainHideLoadouts.UseVisualStyleBackColor = True
        '
        'chkExplainHideTransforms
        '
        Me.chkExplainHideTransforms.AutoSize = True
        Me.chkExplainHideTransforms.Location = New System.Drawing.Point(9, 166)
        Me.chkExplainHideTransforms.Name = "chkExplainHideTransforms"
        Me.chkExplainHideTransforms.Size = New System.Drawing.Size(240, 17)
        Me.chkExplainHideTransforms.TabIndex = 4
        Me.chkExplainHideTransforms.Text = "Hide the Transform Manager dialog explainer."
        Me.chkExplainHideTransforms.UseVisualStyleBackColor = True
        '
        'chkExplainHideCombos
        '
        Me.chkExplainHideCombos.AutoSize = True
        Me.chkExplainHideCombos.Location = New System.Drawing.Point(9, 189)
        Me.chkExplainHideCombos.Name = "chkExplainHideCombos"
        Me.chkExplainHideCombos.Size = New System.Drawing.Size(236, 17)
        Me.chkExplainHideCombos.TabIndex = 5
        Me.chkExplainHideCombos.Text = "Hide the Combination Editor dialog explainer."
        Me.chkExplainHideCombos.UseVisualStyleBackColor = True
        '
        'chkExplainHideLayers
        '
        Me.chkExplainHideLayers.AutoSize = True
        Me.chkExplainHideLayers.Location = New System.Drawing.Point(9, 212)
        Me.chkExplainHideLayers.Name = "chkExplainHideLayers"
        Me.chkExplainHideLayers.Size = New System.Drawing.Size(254, 17)
        Me.chkExplainHideLayers.TabIndex = 6
        Me.chkExplainHideLayers.Text = "Hide the Armor Layers Manager dialog explainer."
        Me.chkExplainHideLayers.UseVisualStyleBackColor = True
        '
        'chkExplainHideSelect
        '
        Me.chkExplainHideSelect.AutoSize = True
        Me.chkExplainHideSelect.Location = New System.Drawing.Point(9, 235)
        Me.chkExplainHideSelect.Name = "chkExplainHideSelect"
        Me.chkExplainHideSelect.Size = New System.Drawing.Size(178, 17)
        Me.chkExplainHideSelect.TabIndex = 7
        Me.chkExplainHideSelect.Text = "Hide the Select dialog explainer."
        Me.chkExplainHideSelect.UseVisualStyleBackColor = True
        '
        'chkExplainHideRandomCharacter
        '
        Me.chkExplainHideRandomCharacter.AutoSize = True
        Me.chkExplainHideRandomCharacter.Location = New System.Drawing.Point(9, 258)
        Me.chkExplainHideRandomCharacter.Name = "chkExplainHideRandomCharacter"
        Me.chkExplainHideRandomCharacter.Size = New System.Drawing.Size(237, 17)
        Me.chkExplainHideRandomCharacter.TabIndex = 8
        Me.chkExplainHideRandomCharacter.Text = "Hide the Random Character dialog explainer."
        Me.chkExplainHideRandomCharacter.UseVisualStyleBackColor = True
        '
        'chkExplainHidePartyLog
        '
        Me.chkExplainHidePartyLog.AutoSize = True
        Me.chkExplainHidePartyLog.Location = New System.Drawing.Point(9, 281)
        Me.chkExplainHidePartyLog.Name = "chkExplainHidePartyLog"
        Me.chkExplainHidePartyLog.Size = New System.Drawing.Size(220, 17)
        Me.chkExplainHidePartyLog.TabIndex = 9
        Me.chkExplainHidePartyLog.Text = "Hide the Party Log Entry dialog explainer."
        Me.chkExplainHidePartyLog.UseVisualStyleBackColor = True
        '
        'chkExplainHideBuildCampaignBook
        '
        Me.chkExplainHideBuildCampaignBook.AutoSize = True
        Me.chkExplainHideBuildCampaignBook.Location = New System.Drawing.Point(9, 304)
        Me.chkExplainHideBuildCampaignBook.Name = "chkExplainHideBuildCampaignBook"
        Me.chkExplainHideBuildCampaignBook.Size = New System.Drawing.Size(257, 17)
        Me.chkExplainHideBuildCampaignBook.TabIndex = 10
        Me.chkExplainHideBuildCampaignBook.Text = "Hide the Build Campaign Book window explainer."
        Me.chkExplainHideBuildCampaignBook.UseVisualStyleBackColor = True
        '
        'chkExplainHideExport
        '
        Me.chkExplainHideExport.AutoSize = True
        Me.chkExplainHideExport.Location = New System.Drawing.Point(9, 327)
        Me.chkExplainHideExport.Name = "chkExplainHideExport"
        Me.chkExplainHideExport.Size = New System.Drawing.Size(242, 17)
        Me.chkExplainHideExport.TabIndex = 11
        Me.chkExplainHideExport.Text = "Hide the Select Export Sheet dialog explainer."
        Me.chkExplainHideExport.UseVisualStyleBackColor = True
        '
        'chkExplainHideConsole
        '
        Me.chkExplainHideConsole.AutoSize = True
        Me.chkExplainHideConsole.Location = New System.Drawing.Point(9, 350)
        Me.chkExplainHideConsole.Name = "chkExplainHideConsole"
        Me.chkExplainHideConsole.Size = New System.Drawing.Size(213, 17)
        Me.chkExplainHideConsole.TabIndex = 12
        Me.chkExplainHideConsole.Text = "Hide the Party Console dialog explainer."
        Me.chkExplainHideConsole.UseVisualStyleBackColor = True
        '
        'chkExplainHidePartyConsoleDesigner
        '
        Me.chkExplainHidePartyConsoleDesigner.AutoSize = True
        Me.chkExplainHidePartyConsoleDesigner.Location = New System.Drawing.Point(9, 373)
        Me.chkExplainHidePartyConsoleDesigner.Name = "chkExplainHidePartyConsoleDesigner"
        Me.chkExplainHidePartyConsoleDesigner.Size = New System.Drawing.Size(258, 17)
        Me.chkExplainHidePartyConsoleDesigner.TabIndex = 13
        Me.chkExplainHidePartyConsoleDesigner.Text = "Hide the Party Console Designer dialog explainer."
        Me.chkExplainHidePartyConsoleDesigner.UseVisualStyleBackColor = True
        '
        'chkExplainHideResync
        '
        Me.chkExplainHideResync.AutoSize = True
        Me.chkExplainHideResync.Location = New System.Drawing.Point(9, 396)
        Me.chkExplainHideResync.Name = "chkExplainHideResync"
        Me.chkExplainHideResync.Size = New System.Drawing.Size(218, 17)
        Me.chkExplainHideResync.TabIndex = 14
        Me.chkExplainHideResync.Text = "Hide the Resynchronize dialog explainer."
        Me.chkExplainHideResync.UseVisualStyleBackColor = True
        '
        'chkExplainHideEditModes
        '
        Me.chkExplainHideEditModes.AutoSize = True
        Me.chkExplainHideEditModes.Location = New System.Drawing.Point(9, 419)
        Me.chkExplainHideEditModes.Name = "chkExplainHideEditModes"
        Me.chkExplainHideEditModes.Size = New System.Drawing.Size(201, 17)
        Me.chkExplainHideEditModes.TabIndex = 17
        Me.chkExplainHideEditModes.Text = "Hide the Edit Modes dialog explainer."
        Me.chkExplainHideEditModes.UseVisualStyleBackColor = True
        '
        'chkExplainHideProtectDoll
        '
        Me.chkExplainHideProtectDoll.AutoSize = True
        Me.chkExplainHideProtectDoll.Location = New System.Drawing.Point(9, 442)
        Me.chkExplainHideProtectDoll.Name = "chkExplainHideProtectDoll"
        Me.chkExplainHideProtectDoll.Size = New System.Drawing.Size(279, 17)
        Me.chkExplainHideProtectDoll.TabIndex = 15
        Me.chkExplainHideProtectDoll.Text = "Hide the Protection dialog Protection Image explainer."
        Me.chkExplainHideProtectDoll.UseVisualStyleBackColor = True
        '
        'chkExplainHideHitLocations
        '
        Me.chkExplainHideHitLocations.AutoSize = True
        Me.chkExplainHideHitLocations.Location = New System.Drawing.Point(9, 465)
        Me.chkExplainHideHitLocations.Name = "chkExplainHideHitLocations"
        Me.chkExplainHideHitLocations.Size = New System.Drawing.Size(261, 17)
        Me.chkExplainHideHitLocations.TabIndex = 16
        Me.chkExplainHideHitLocations.Text = "Hide the Protection dialog Hit Locations explainer."
        Me.chkExplainHideHitLocations.UseVisualStyleBackColor = True
        '
        'chkExplainHideProtectOptions
        '
        Me.chkExplainHideProtectOptions.AutoSize = True
        Me.chkExplainHideProtectOptions.Location = New System.Drawing.Point(9, 488)
        Me.chkExplainHideProtectOptions.Name = "chkExplainHideProtectOptions"
        Me.chkExplainHideProtectOptions.Size = New System.Drawing.Size(233, 17)
        Me.chkExplainHideProtectOptions.TabIndex = 18
        Me.chkExplainHideProtectOptions.Text = "Hide the Protection dialog options explainer."
        Me.chkExplainHideProtectOptions.UseVisualStyleBackColor = True
        '
        'blockWindow
        '
        Me.blockWindow.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockWindow.ContentBackColor = System.Drawing.Color.White
        Me.blockWindow.Controls.Add(Me.Panel37)
        Me.blockWindow.Controls.Add(Me.Label76)
        Me.blockWindow.Controls.Add(Me.chkShowAllSystemMods)
        Me.blockWindow.Controls.Add(Me.UsrWarningLabel3)
        Me.blockWindow.Controls.Add(Me.chkShowEnhancedMoveInMoveBox)
        Me.blockWindow.Controls.Add(Me.Label66)
        Me.blockWindow.Controls.Add(Me.chkAllowAutoTablet)
        Me.blockWindow.Controls.Add(Me.Label60)
        Me.blockWindow.Controls.Add(Me.chkAllowMultiRowTraitTabs)
        Me.blockWindow.Controls.Add(Me.Label69)
        Me.blockWindow.Image = Nothing
        Me.blockWindow.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockWindow.Location = New System.Drawing.Point(3, 978)
        Me.blockWindow.Name = "blockWindow"
        Me.blockWindow.Prompt = "Options that affect how various windows are presented to you."
        Me.blockWindow.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockWindow.PromptForeColor = System.Drawing.Color.Black
        Me.blockWindow.ScaleImage = False
        Me.blockWindow.ShowImage = False
        Me.blockWindow.Size = New System.Drawing.Size(406, 369)
        Me.blockWindow.SubduedTitle = True
        Me.blockWindow.TabIndex = 4
        Me.blockWindow.Title = "WIndows & Boxes"
        Me.blockWindow.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockWindow.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel37
        '
        Me.Panel37.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel37.Controls.Add(Me.txtMinFontSize)
        Me.Panel37.Controls.Add(Me.Label74)
        Me.Panel37.Location = New System.Drawing.Point(9, 49)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(388, 25)
        Me.Panel37.TabIndex = 0
        '
        'txtMinFontSize
        '
        Me.txtMinFontSize.Location = New System.Drawing.Point(151, 3)
        Me.txtMinFontSize.Name = "txtMinFontSize"
        Me.txtMinFontSize.Size = New System.Drawing.Size(50, 20)
        Me.txtMinFontSize.TabIndex = 1
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(3, 6)
        Me.Label74.Margin = New System.Windows.Forms.Padding(3)
        Me.Label74.Name = "Label74"
        Me.Label74.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.Label74.Size = New System.Drawing.Size(140, 16)
        Me.Label74.TabIndex = 0
        Me.Label74.Text = "Minimum View Info font size:"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.BackColor = System.Drawing.SystemColors.Info
        Me.Label76.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label76.Location = New System.Drawing.Point(9, 77)
        Me.Label76.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label76.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label76.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(388, 39)
        Me.Label76.TabIndex = 1
        Me.Label76.Text = "The way fonts are handled in rich text boxes can sometimes make them appear small" & _
            " and hard to read. If you specify a minimum font size here, most text should rema" & _
            "in at a readable size."
        '
        'chkShowAllSystemMods
        '
        Me.chkShowAllSystemMods.AutoSize = True
        Me.chkShowAllSystemMods.Location = New System.Drawing.Point(9, 122)
        Me.chkShowAllSystemMods.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkShowAllSystemMods.Name = "chkShowAllSystemMods"
        Me.chkShowAllSystemMods.Size = New System.Drawing.Size(302, 17)
        Me.chkShowAllSystemMods.TabIndex = 2
        Me.chkShowAllSystemMods.Text = "Allow display of non-relevant modifiers in Modifiers window."
        Me.chkShowAllSystemMods.UseVisualStyleBackColor = True
        '
        'UsrWarningLabel3
        '
        Me.UsrWarningLabel3.BackColor = System.Drawing.SystemColors.Info
        Me.UsrWarningLabel3.ForeColor = System.Drawing.SystemColors.InfoText
        Me.UsrWarningLabel3.Image = My.Resources.Resources.alpha_16_warning
        Me.UsrWarningLabel3.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.UsrWarningLabel3.Location = New System.Drawing.Point(9, 139)
        Me.UsrWarningLabel3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.UsrWarningLabel3.Name = "UsrWarningLabel3"
        Me.UsrWarningLabel3.ScaleImage = False
        Me.UsrWarningLabel3.Size = New System.Drawing.Size(388, 16)
        Me.UsrWarningLabel3.TabIndex = 3
        Me.UsrWarningLabel3.Text = "Not recommended unless you're an expert user."
        '
        'chkShowEnhancedMoveInMoveBox
        '
        Me.chkShowEnhancedMoveInMoveBox.AutoSize = True
        Me.chkShowEnhancedMoveInMoveBox.Location = New System.Drawing.Point(9, 161)
        Me.chkShowEnhancedMoveInMoveBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkShowEnhancedMoveInMoveBox.Name = "chkShowEnhancedMoveInMoveBox"
        Me.chkShowEnhancedMoveInMoveBox.Size = New System.Drawing.Size(366, 17)
        Me.chkShowEnhancedMoveInMoveBox.TabIndex = 4
        Me.chkShowEnhancedMoveInMoveBox.Text = "Show Enhanced Move movement rates in Encumbrance && Move boxes."
        Me.chkShowEnhancedMoveInMoveBox.UseVisualStyleBackColor = True
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.BackColor = System.Drawing.SystemColors.Info
        Me.Label66.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label66.Location = New System.Drawing.Point(9, 178)
        Me.Label66.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
