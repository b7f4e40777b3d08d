Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statusCaption = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusStats = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLanguages = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusCultures = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusAds = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusPerks = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusDisads = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusQuirks = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusSkills = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusSpells = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusTotal = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusUnspent = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusEquipment = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusMoney = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusSpring = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusSearch = New System.Windows.Forms.ToolStripStatusLabel()
        Me.splitUIandLog = New System.Windows.Forms.SplitContainer()
        Me.splitUIandViewInfo = New System.Windows.Forms.SplitContainer()
        Me.tabUserView = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.splitSysTraitsAndCharView = New System.Windows.Forms.SplitContainer()
        Me.usrCompactViewLibraryList = New GCA5.usrLibraryPanel()
        Me.panelLibraryButtons = New System.Windows.Forms.Panel()
        Me.flowUnified = New GCA5.JumplessFlowLayoutPanel()
        Me.CharacterToolStrip = New System.Windows.Forms.ToolStrip()
        Me.toolbuttonLibraryPane = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator52 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbuttonFlowDirection = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolbuttonFlowDirectionLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbuttonFlowDirectionLeftNoWrap = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbuttonFlowDirectionTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbuttonFlowDirectionTopNoWrap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator51 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbuttonUnifiedLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitVertFlowOverride = New System.Windows.Forms.ToolStripButton()
        Me.toolbitHorizFlowOverride = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitEdit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitDecrement = New System.Windows.Forms.ToolStripButton()
        Me.toolbitIncrement = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitModifiers = New System.Windows.Forms.ToolStripButton()
        Me.C1DockingTabPage3 = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabTraits = New C1.Win.C1Command.C1DockingTab()
        Me.popupTabTraits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.popupTraitsTabsAtTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.popupTraitsTabsAtBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabAttributes = New C1.Win.C1Command.C1DockingTabPage()
        Me.usrTraitAttributes = New GCA5.usrClassicTraitAttributes()
        Me.tabLanguages = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabCultures = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabAdvantages = New C1.Win.C1Command.C1DockingTabPage()
        Me.usrTraits = New GCA5.usrClassicTraitLists()
        Me.tabPerks = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabDisadvantages = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabQuirks = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabFeatures = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabSkills = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabSpells = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabEquipment = New C1.Win.C1Command.C1DockingTabPage()
        Me.tabTemplates = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1DockingTabPage4 = New C1.Win.C1Command.C1DockingTabPage()
        Me.splitSheetView = New System.Windows.Forms.SplitContainer()
        Me.usrSheetViewLibraryList = New GCA5.usrLibraryPanel()
        Me.splitPreview = New System.Windows.Forms.SplitContainer()
        Me.C1PreviewThumbnailView1 = New C1.Win.C1Preview.C1PreviewThumbnailView()
        Me.lblProblems = New System.Windows.Forms.Label()
        Me.PreviewToolStrip = New System.Windows.Forms.ToolStrip()
        Me.toolbitPreviewLibraryPane = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPreviewThumbsPane = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitPreviewPrint = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPreviewPageSetup = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitPreviewFacingPages = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPreviewSinglePage = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPreviewWholePage = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPreviewPageWidth = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitPreviewZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPreviewZoomText = New System.Windows.Forms.ToolStripLabel()
        Me.toolbitPreviewZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitPreviewFavorite = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.toolbitComboSheets = New System.Windows.Forms.ToolStripComboBox()
        Me.toolbitPreviewEndEdit = New System.Windows.Forms.ToolStripButton()
        Me.C1DockingTabPage5 = New C1.Win.C1Command.C1DockingTabPage()
        Me.partyDisplay = New GCA5.PartyConsole()
        Me.splitUsesAndInfo = New System.Windows.Forms.SplitContainer()
        Me.UsesManager = New GCA5.usrUsesManager()
        Me.splitViewInfoAndLog = New System.Windows.Forms.SplitContainer()
        Me.panelViewInfo = New System.Windows.Forms.Panel()
        Me.rtfViewInfo = New System.Windows.Forms.RichTextBox()
        Me.panelViewInfoHeader = New System.Windows.Forms.Panel()
        Me.btnInfoCopy = New System.Windows.Forms.Button()
        Me.btnCloseViewInfo = New System.Windows.Forms.Button()
        Me.labelViewInfoCaption = New System.Windows.Forms.Label()
        Me.usrLogPanel = New GCA5.usrLogPanel()
        Me.tabCharacters = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.CharTabsImages = New System.Windows.Forms.ImageList(Me.components)
        Me.FileToolStrip = New System.Windows.Forms.ToolStrip()
        Me.toolbitNew = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolbitNewDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitNewChoose = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitOpen = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolbitSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitExport = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripSeparator44 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitPrint = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolbitPreview = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitLibrary = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolbitLibrary2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitCharLibrary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator46 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitReloadLibrary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitOptions = New System.Windows.Forms.ToolStripButton()
        Me.toolbitSheetOptions = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitDisplayPrefs = New System.Windows.Forms.ToolStripButton()
        Me.SecondaryToolStrip = New System.Windows.Forms.ToolStrip()
        Me.toolbitCampaignLog = New System.Windows.Forms.ToolStripButton()
        Me.toolbitCampaignSettings = New System.Windows.Forms.ToolStripButton()
        Me.toolbitLoadoutManager = New System.Windows.Forms.ToolStripButton()
        Me.toolbitTransformManager = New System.Windows.Forms.ToolStripButton()
        Me.toolbitProtection = New System.Windows.Forms.ToolStripButton()
        Me.toolbitAppearance = New System.Windows.Forms.ToolStripButton()
        Me.toolbitPortrait = New System.Windows.Forms.ToolStripButton()
        Me.toolbitNotes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitSearch = New System.Windows.Forms.ToolStripButton()
        Me.toolbitUndelete = New System.Windows.Forms.ToolStripButton()
        Me.DisplayToolStrip = New System.Windows.Forms.ToolStrip()
        Me.toolbitShowHidden = New System.Windows.Forms.ToolStripButton()
        Me.toolbitShowComponents = New System.Windows.Forms.ToolStripButton()
        Me.toolbitShowDirty = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitEasyDrag = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitCompactMode = New System.Windows.Forms.ToolStripButton()
        Me.toolbitClassicMode = New System.Windows.Forms.ToolStripButton()
        Me.toolbitSheetMode = New System.Windows.Forms.ToolStripButton()
        Me.toolbitConsoleMode = New System.Windows.Forms.ToolStripButton()
        Me.C1PrintDocument1 = New C1.C1Preview.C1PrintDocument()
        Me.popupTraitBoxes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRightClickEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurightclickModifiers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightclickCollapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickConvertTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnurightclickDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClickCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickCopyTraits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickCopyMods = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClickHighlight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightYellow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightPink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightMagenta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightLime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightCyan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightRed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightGreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightBlue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator49 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClickHighlightOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickHighlightOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickGMSheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickGMSheetOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickGMSheetOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickBonuses = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickBonusesOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickBonusesOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickParent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickParentAddTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickParentRemoveFrom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClickParentAddFlag = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickParentRemoveFlag = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickComponent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickComponentEnable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickComponentDisable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickLoadout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickLoadoutAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickLoadoutRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator48 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClickLoadoutAddTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClickNeeds = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickNeedsCheckAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRightClickNeedsCheckSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.menuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNewChoose = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileMRUItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileSaveAsTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileSaveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuFileLibrary = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFilePreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFilePageSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator43 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuFileExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuEditCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuEditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuEditPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTraits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsModifiers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsCollapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsConvertTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraitsDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator37 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraitsCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsCopyTraits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsCopyMods = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraitsHighlight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightYellow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightPink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightMagenta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightLime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightCyan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightRed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightGreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightBlue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator50 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraitsHighlightOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsHighlightOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsGMSheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsGMSheetOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsGMSheetOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsBonuses = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsBonusesOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsBonusesOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsParent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsParentAddTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsParentRemoveFrom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator39 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraitsParentAddFlag = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsParentRemoveFlag = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsComponent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsComponentEnable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsComponentDisable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsLoadout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsLoadoutAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsLoadoutRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator53 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator40 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraitsNeeds = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsNeedsCheckAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraitsNeedsCheckSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsRecalcAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuCharacterResync = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuCharacterLibrary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator41 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuCharacterNeedsCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuCharacterNeedsCheckAllTraits = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator35 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuViewGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuCharacterTags = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuViewAppearance = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewCampaignLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewCampaignSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewDescription = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewLoadouts = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewNotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewPortrait = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewProtection = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewTransform = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuParty = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartySave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartyLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsToolbars = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsToolbarFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsToolbarCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsToolbarDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator47 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuToolsToolbarLock = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsTraitInfoPane = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsLoggingPane = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoggingPaneLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewLoggingBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewLoggingRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsFloater = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuViewZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewZoomNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewZoomMedium = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewZoomLarge = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuViewZoomTouch = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuViewZoomTabletMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsPlugins = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuToolsBuildBook = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuToolsRandomCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsNewRandomCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator42 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuToolsSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsUndelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuToolsSheetOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuToolsOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelpGuide = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuHelpUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelpForceUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator45 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuHelpCredits = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.splitUIandLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitUIandLog.Panel1.SuspendLayout()
        Me.splitUIandLog.Panel2.SuspendLayout()
        Me.splitUIandLog.SuspendLayout()
        CType(Me.splitUIandViewInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitUIandViewInfo.Panel1.SuspendLayout()
        Me.splitUIandViewInfo.Panel2.SuspendLayout()
        Me.splitUIandViewInfo.SuspendLayout()
        CType(Me.tabUserView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUserView.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.splitSysTraitsAndCharView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitSysTraitsAndCharView.Panel1.SuspendLayout()
        Me.splitSysTraitsAndCharView.Panel2.SuspendLayout()
        Me.splitSysTraitsAndCharView.SuspendLayout()
        Me.CharacterToolStrip.SuspendLayout()
        Me.C1DockingTabPage3.SuspendLayout()
        CType(Me.tabTraits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTraits.SuspendLayout()
        Me.popupTabTraits.SuspendLayout()
        Me.tabAttributes.SuspendLayout()
        Me.tabAdvantages.SuspendLayout()
        Me.C1DockingTabPage4.SuspendLayout()
        CType(Me.splitSheetView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitSheetView.Panel1.SuspendLayout()
        Me.splitSheetView.Panel2.SuspendLayout()
        Me.splitSheetView.SuspendLayout()
        CType(Me.splitPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitPreview.Panel1.SuspendLayout()
        Me.splitPreview.Panel2.SuspendLayout()
        Me.splitPreview.SuspendLayout()
        Me.PreviewToolStrip.SuspendLayout()
        Me.C1DockingTabPage5.SuspendLayout()
        CType(Me.splitUsesAndInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitUsesAndInfo.Panel1.SuspendLayout()
        Me.splitUsesAndInfo.Panel2.SuspendLayout()
        Me.splitUsesAndInfo.SuspendLayout()
        CType(Me.splitViewInfoAndLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitViewInfoAndLog.Panel1.SuspendLayout()
        Me.splitViewInfoAndLog.SuspendLayout()
        Me.panelViewInfo.SuspendLayout()
        Me.panelViewInfoHeader.SuspendLayout()
        CType(Me.tabCharacters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCharacters.SuspendLayout()
        Me.FileToolStrip.SuspendLayout()
        Me.SecondaryToolStrip.SuspendLayout()
        Me.DisplayToolStrip.SuspendLayout()
        CType(Me.C1PrintDocument1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popupTraitBoxes.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.splitUIandLog)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tabCharacters)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(1001, 499)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(1001, 616)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.FileToolStrip)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.SecondaryToolStrip)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.DisplayToolStrip)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusCaption, Me.statusProgressBar, Me.statusText, Me.statusStats, Me.statusLanguages, Me.statusCultures, Me.statusAds, Me.statusPerks, Me.statusDisads, Me.statusQuirks, Me.statusSkills, Me.statusSpells, Me.statusTotal, Me.statusUnspent, Me.statusEquipment, Me.statusMoney, Me.statusSpring, Me.statusSearch})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1001, 24)
        Me.StatusStrip1.TabIndex = 0
        '
        'statusCaption
        '
        Me.statusCaption.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusCaption.Name = "statusCaption"
        Me.statusCaption.Size = New System.Drawing.Size(27, 19)
        Me.statusCaption.Text = "OK"
        '
        'statusProgressBar
        '
        Me.statusProgressBar.Enabled = False
        Me.statusProgressBar.Name = "statusProgressBar"
        Me.statusProgressBar.Size = New System.Drawing.Size(100, 18)
        Me.statusProgressBar.Visible = False
        '
        'statusText
        '
        Me.statusText.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusText.Name = "statusText"
        Me.statusText.Size = New System.Drawing.Size(64, 19)
        Me.statusText.Text = "Copyright"
        '
        'statusStats
        '
        Me.statusStats.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusStats.Name = "statusStats"
        Me.statusStats.Size = New System.Drawing.Size(48, 19)
        Me.statusStats.Text = "Stats: 0"
        '
        'statusLanguages
        '
        Me.statusLanguages.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusLanguages.Name = "statusLanguages"
        Me.statusLanguages.Size = New System.Drawing.Size(80, 19)
        Me.statusLanguages.Text = "Languages: 0"
        '
        'statusCultures
        '
        Me.statusCultures.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusCultures.Name = "statusCultures"
        Me.statusCultures.Size = New System.Drawing.Size(67, 19)
        Me.statusCultures.Text = "Cultures: 0"
        '
        'statusAds
        '
        Me.statusAds.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusAds.Name = "statusAds"
        Me.statusAds.Size = New System.Drawing.Size(43, 19)
        Me.statusAds.Text = "Ads: 0"
        '
        'statusPerks
        '
        Me.statusPerks.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusPerks.Name = "statusPerks"
        Me.statusPerks.Size = New System.Drawing.Size(51, 19)
        Me.statusPerks.Text = "Perks: 0"
        '
        'statusDisads
        '
        Me.statusDisads.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusDisads.Name = "statusDisads"
        Me.statusDisads.Size = New System.Drawing.Size(62, 19)
        Me.statusDisads.Text = "Disads: -0"
        '
        'statusQuirks
        '
        Me.statusQuirks.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusQuirks.Name = "statusQuirks"
        Me.statusQuirks.Size = New System.Drawing.Size(59, 19)
        Me.statusQuirks.Text = "Qurks: -0"
        '
        'statusSkills
        '
        Me.statusSkills.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusSkills.Name = "statusSkills"
        Me.statusSkills.Size = New System.Drawing.Size(49, 19)
        Me.statusSkills.Text = "Skills: 0"
        '
        'statusSpells
        '
        Me.statusSpells.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusSpells.Name = "statusSpells"
        Me.statusSpells.Size = New System.Drawing.Size(53, 19)
        Me.statusSpells.Text = "Spells: 0"
        '
        'statusTotal
        '
        Me.statusTotal.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusTotal.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.statusTotal.Name = "statusTotal"
        Me.statusTotal.Size = New System.Drawing.Size(51, 19)
        Me.statusTotal.Text = "Total: 0"
        '
        'statusUnspent
        '
        Me.statusUnspent.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusUnspent.Name = "statusUnspent"
        Me.statusUnspent.Size = New System.Drawing.Size(67, 19)
        Me.statusUnspent.Text = "Unspent: 0"
        '
        'statusEquipment
        '
        Me.statusEquipment.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusEquipment.Name = "statusEquipment"
        Me.statusEquipment.Size = New System.Drawing.Size(87, 19)
        Me.statusEquipment.Text = "Equipment: $0"
        '
        'statusMoney
        '
        Me.statusMoney.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusMoney.Name = "statusMoney"
        Me.statusMoney.Size = New System.Drawing.Size(66, 19)
        Me.statusMoney.Text = "Money: $0"
        '
        'statusSpring
        '
        Me.statusSpring.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.statusSpring.Name = "statusSpring"
        Me.statusSpring.Size = New System.Drawing.Size(112, 19)
        Me.statusSpring.Spring = True
        '
        'statusSearch
        '
        Me.statusSearch.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.statusSearch.Name = "statusSearch"
        Me.statusSearch.Size = New System.Drawing.Size(67, 19)
        Me.statusSearch.Text = "searching..."
        Me.statusSearch.Visible = False
        '
        'splitUIandLog
        '
        Me.splitUIandLog.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitUIandLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitUIandLog.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.splitUIandLog.Location = New System.Drawing.Point(0, 25)
        Me.splitUIandLog.Name = "splitUIandLog"
        Me.splitUIandLog.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitUIandLog.Panel1
        '
        Me.splitUIandLog.Panel1.Controls.Add(Me.splitUIandViewInfo)
        '
        'splitUIandLog.Panel2
        '
        Me.splitUIandLog.Panel2.Controls.Add(Me.usrLogPanel)
        Me.splitUIandLog.Size = New System.Drawing.Size(1001, 474)
        Me.splitUIandLog.SplitterDistance = 372
        Me.splitUIandLog.TabIndex = 0
        Me.splitUIandLog.TabStop = False
        '
        'splitUIandViewInfo
        '
        Me.splitUIandViewInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitUIandViewInfo.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitUIandViewInfo.Location = New System.Drawing.Point(0, 0)
        Me.splitUIandViewInfo.Name = "splitUIandViewInfo"
        '
        'splitUIandViewInfo.Panel1
        '
        Me.splitUIandViewInfo.Panel1.Controls.Add(Me.tabUserView)
        '
        'splitUIandViewInfo.Panel2
        '
        Me.splitUIandViewInfo.Panel2.Controls.Add(Me.splitUsesAndInfo)
        Me.splitUIandViewInfo.Size = New System.Drawing.Size(1001, 372)
        Me.splitUIandViewInfo.SplitterDistance = 754
        Me.splitUIandViewInfo.TabIndex = 0
        Me.splitUIandViewInfo.TabStop = False
        '
        'tabUserView
        '
        Me.tabUserView.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabUserView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tabUserView.Controls.Add(Me.C1DockingTabPage2)
        Me.tabUserView.Controls.Add(Me.C1DockingTabPage3)
        Me.tabUserView.Controls.Add(Me.C1DockingTabPage4)
        Me.tabUserView.Controls.Add(Me.C1DockingTabPage5)
        Me.tabUserView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabUserView.Location = New System.Drawing.Point(0, 0)
        Me.tabUserView.Name = "tabUserView"
        Me.tabUserView.Size = New System.Drawing.Size(754, 372)
        Me.tabUserView.TabIndex = 1
        Me.tabUserView.TabsSpacing = 0
        Me.tabUserView.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.tabUserView.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.splitSysTraitsAndCharView)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(754, 348)
        Me.C1DockingTabPage2.TabIndex = 0
        Me.C1DockingTabPage2.Text = "Unified"
        '
        'splitSysTraitsAndCharView
        '
        Me.splitSysTraitsAndCharView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSysTraitsAndCharView.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitSysTraitsAndCharView.Location = New System.Drawing.Point(0, 0)
        Me.splitSysTraitsAndCharView.Name = "splitSysTraitsAndCharView"
        '
        'splitSysTraitsAndCharView.Panel1
        '
        Me.splitSysTraitsAndCharView.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.splitSysTraitsAndCharView.Panel1.Controls.Add(Me.usrCompactViewLibraryList)
        Me.splitSysTraitsAndCharView.Panel1.Controls.Add(Me.panelLibraryButtons)
        '
        'splitSysTraitsAndCharView.Panel2
        '
        Me.splitSysTraitsAndCharView.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.splitSysTraitsAndCharView.Panel2.Controls.Add(Me.flowUnified)
        Me.splitSysTraitsAndCharView.Panel2.Controls.Add(Me.CharacterToolStrip)
        Me.splitSysTraitsAndCharView.Size = New System.Drawing.Size(754, 348)
        Me.splitSysTraitsAndCharView.SplitterDistance = 225
        Me.splitSysTraitsAndCharView.TabIndex = 0
        Me.splitSysTraitsAndCharView.TabStop = False
        '
        'usrCompactViewLibraryList
        '
        Me.usrCompactViewLibraryList.Character = Nothing
        Me.usrCompactViewLibraryList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usrCompactViewLibraryList.Location = New System.Drawing.Point(0, 0)
        Me.usrCompactViewLibraryList.Name = "usrCompactViewLibraryList"
        Me.usrCompactViewLibraryList.ShowFilterPane = True
        Me.usrCompactViewLibraryList.Size = New System.Drawing.Size(225, 348)
        Me.usrCompactViewLibraryList.TabIndex = 13
        Me.usrCompactViewLibraryList.TraitList = GCA5Engine.TraitTypes.All
        '
        'panelLibraryButtons
        '
        Me.panelLibraryButtons.AutoSize = True
        Me.panelLibraryButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panelLibraryButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelLibraryButtons.Location = New System.Drawing.Point(0, 348)
        Me.panelLibraryButtons.Name = "panelLibraryButtons"
        Me.panelLibraryButtons.Size = New System.Drawing.Size(225, 0)
        Me.panelLibraryButtons.TabIndex = 12
        '
        'flowUnified
        '
        Me.flowUnified.AutoScroll = True
        Me.flowUnified.BackColor = System.Drawing.SystemColors.Window
        Me.flowUnified.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flowUnified.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flowUnified.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flowUnified.Location = New System.Drawing.Point(0, 31)
        Me.flowUnified.Name = "flowUnified"
        Me.flowUnified.Size = New System.Drawing.Size(525, 317)
        Me.flowUnified.TabIndex = 0
        Me.flowUnified.TabStop = True
        '
        'CharacterToolStrip
        '
        Me.CharacterToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.CharacterToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbuttonLibraryPane, Me.ToolStripSeparator52, Me.toolbuttonFlowDirection, Me.toolbitVertFlowOverride, Me.toolbitHorizFlowOverride, Me.ToolStripSeparator26, Me.toolbitEdit, Me.ToolStripSeparator12, Me.toolbitDecrement, Me.toolbitIncrement, Me.ToolStripSeparator13, Me.toolbitDelete, Me.ToolStripSeparator20, Me.toolbitModifiers})
        Me.CharacterToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.CharacterToolStrip.Name = "CharacterToolStrip"
        Me.CharacterToolStrip.Size = New System.Drawing.Size(525, 31)
        Me.CharacterToolStrip.TabIndex = 9
        Me.CharacterToolStrip.Text = "ToolStrip3"
        '
        'toolbuttonLibraryPane
        '
        Me.toolbuttonLibraryPane.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonLibraryPane.Image = CType(resources.GetObject("toolbuttonLibraryPane.Image"), System.Drawing.Image)
        Me.toolbuttonLibraryPane.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonLibraryPane.Name = "toolbuttonLibraryPane"
        Me.toolbuttonLibraryPane.Size = New System.Drawing.Size(28, 28)
        Me.toolbuttonLibraryPane.Text = "Library Pane"
        '
        'ToolStripSeparator52
        '
        Me.ToolStripSeparator52.Name = "ToolStripSeparator52"
        Me.ToolStripSeparator52.Size = New System.Drawing.Size(6, 31)
        '
        'toolbuttonFlowDirection
        '
        Me.toolbuttonFlowDirection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonFlowDirection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbuttonFlowDirectionLeft, Me.toolbuttonFlowDirectionLeftNoWrap, Me.toolbuttonFlowDirectionTop, Me.toolbuttonFlowDirectionTopNoWrap, Me.ToolStripSeparator51, Me.toolbuttonUnifiedLayout})
        Me.toolbuttonFlowDirection.Image = My.Resources.Resources.alpha_24_flow_left_to_right_breaks
        Me.toolbuttonFlowDirection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonFlowDirection.Name = "toolbuttonFlowDirection"
        Me.toolbuttonFlowDirection.Size = New System.Drawing.Size(37, 28)
        Me.toolbuttonFlowDirection.Text = "Layout"
        '
        'toolbuttonFlowDirectionLeft
        '
        Me.toolbuttonFlowDirectionLeft.Image = My.Resources.Resources.alpha_24_flow_left_to_right_breaks
        Me.toolbuttonFlowDirectionLeft.Name = "toolbuttonFlowDirectionLeft"
        Me.toolbuttonFlowDirectionLeft.Size = New System.Drawing.Size(208, 22)
        Me.toolbuttonFlowDirectionLeft.Text = "Left to Right"
        '
        'toolbuttonFlowDirectionLeftNoWrap
        '
        Me.toolbuttonFlowDirectionLeftNoWrap.Image = My.Resources.Resources.alpha_24_flow_left_to_right_nowrap
        Me.toolbuttonFlowDirectionLeftNoWrap.Name = "toolbuttonFlowDirectionLeftNoWrap"
        Me.toolbuttonFlowDirectionLeftNoWrap.Size = New System.Drawing.Size(208, 22)
        Me.toolbuttonFlowDirectionLeftNoWrap.Text = "Left to Right - No Wrap"
        '
        'toolbuttonFlowDirectionTop
        '
        Me.toolbuttonFlowDirectionTop.Image = My.Resources.Resources.alpha_24_flow_top_to_bottom_breaks
        Me.toolbuttonFlowDirectionTop.Name = "toolbuttonFlowDirectionTop"
        Me.toolbuttonFlowDirectionTop.Size = New System.Drawing.Size(208, 22)
        Me.toolbuttonFlowDirectionTop.Text = "Top to Bottom"
        '
        'toolbuttonFlowDirectionTopNoWrap
        '
        Me.toolbuttonFlowDirectionTopNoWrap.Image = My.Resources.Resources.alpha_24_flow_top_to_bottom_nowrap
        Me.toolbuttonFlowDirectionTopNoWrap.Name = "toolbuttonFlowDirectionTopNoWrap"
        Me.toolbuttonFlowDirectionTopNoWrap.Size = New System.Drawing.Size(208, 22)
        Me.toolbuttonFlowDirectionTopNoWrap.Text = "Top to Bottom - No Wrap"
        '
        'ToolStripSeparator51
        '
        Me.ToolStripSeparator51.Name = "ToolStripSeparator51"
        Me.ToolStripSeparator51.Size = New System.Drawing.Size(205, 6)
        '
        'toolbuttonUnifiedLayout
        '
        Me.toolbuttonUnifiedLayout.Image = My.Resources.Resources.alpha_24_design
        Me.toolbuttonUnifiedLayout.Name = "toolbuttonUnifiedLayout"
        Me.toolbuttonUnifiedLayout.Size = New System.Drawing.Size(208, 22)
        Me.toolbuttonUnifiedLayout.Text = "Layout Options..."
        '
        'toolbitVertFlowOverride
        '
        Me.toolbitVertFlowOverride.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitVertFlowOverride.Image = My.Resources.Resources.alpha_24_same_width
        Me.toolbitVertFlowOverride.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitVertFlowOverride.Name = "toolbitVertFlowOverride"
        Me.toolbitVertFlowOverride.Size = New System.Drawing.Size(28, 28)
        Me.toolbitVertFlowOverride.Text = "Vertical Page Override"
        '
        'toolbitHorizFlowOverride
        '
        Me.toolbitHorizFlowOverride.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitHorizFlowOverride.Image = My.Resources.Resources.alpha_24_same_height
        Me.toolbitHorizFlowOverride.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitHorizFlowOverride.Name = "toolbitHorizFlowOverride"
        Me.toolbitHorizFlowOverride.Size = New System.Drawing.Size(28, 28)
        Me.toolbitHorizFlowOverride.Text = "Horizontal Page Override"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitEdit
        '
        Me.toolbitEdit.Enabled = False
        Me.toolbitEdit.Image = CType(resources.GetObject("toolbitEdit.Image"), System.Drawing.Image)
        Me.toolbitEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitEdit.Name = "toolbitEdit"
        Me.toolbitEdit.Size = New System.Drawing.Size(64, 28)
        Me.toolbitEdit.Text = "Edit..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitDecrement
        '
        Me.toolbitDecrement.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitDecrement.Enabled = False
        Me.toolbitDecrement.Image = CType(resources.GetObject("toolbitDecrement.Image"), System.Drawing.Image)
        Me.toolbitDecrement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitDecrement.Name = "toolbitDecrement"
        Me.toolbitDecrement.Size = New System.Drawing.Size(28, 28)
        Me.toolbitDecrement.Text = "Decrease Level"
        '
        'toolbitIncrement
        '
        Me.toolbitIncrement.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitIncrement.Enabled = False
        Me.toolbitIncrement.Image = CType(resources.GetObject("toolbitIncrement.Image"), System.Drawing.Image)
        Me.toolbitIncrement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitIncrement.Name = "toolbitIncrement"
        Me.toolbitIncrement.Size = New System.Drawing.Size(28, 28)
        Me.toolbitIncrement.Text = "Increase Level"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitDelete
        '
        Me.toolbitDelete.Enabled = False
        Me.toolbitDelete.Image = CType(resources.GetObject("toolbitDelete.Image"), System.Drawing.Image)
        Me.toolbitDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitDelete.Name = "toolbitDelete"
        Me.toolbitDelete.Size = New System.Drawing.Size(68, 28)
        Me.toolbitDelete.Text = "Delete"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitModifiers
        '
        Me.toolbitModifiers.Enabled = False
        Me.toolbitModifiers.Image = CType(resources.GetObject("toolbitModifiers.Image"), System.Drawing.Image)
        Me.toolbitModifiers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitModifiers.Name = "toolbitModifiers"
        Me.toolbitModifiers.Size = New System.Drawing.Size(94, 28)
        Me.toolbitModifiers.Text = "Modifiers..."
        '
        'C1DockingTabPage3
        '
        Me.C1DockingTabPage3.Controls.Add(Me.tabTraits)
        Me.C1DockingTabPage3.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage3.Name = "C1DockingTabPage3"
        Me.C1DockingTabPage3.Padding = New System.Windows.Forms.Padding(2)
        Me.C1DockingTabPage3.Size = New System.Drawing.Size(754, 348)
        Me.C1DockingTabPage3.TabIndex = 1
        Me.C1DockingTabPage3.Text = "Classic"
        '
        'tabTraits
        '
        Me.tabTraits.ContextMenuStrip = Me.popupTabTraits
        Me.tabTraits.Controls.Add(Me.tabAttributes)
        Me.tabTraits.Controls.Add(Me.tabLanguages)
        Me.tabTraits.Controls.Add(Me.tabCultures)
        Me.tabTraits.Controls.Add(Me.tabAdvantages)
        Me.tabTraits.Controls.Add(Me.tabPerks)
        Me.tabTraits.Controls.Add(Me.tabDisadvantages)
        Me.tabTraits.Controls.Add(Me.tabQuirks)
        Me.tabTraits.Controls.Add(Me.tabFeatures)
        Me.tabTraits.Controls.Add(Me.tabSkills)
        Me.tabTraits.Controls.Add(Me.tabSpells)
        Me.tabTraits.Controls.Add(Me.tabEquipment)
        Me.tabTraits.Controls.Add(Me.tabTemplates)
        Me.tabTraits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabTraits.HotTrack = True
        Me.tabTraits.Location = New System.Drawing.Point(2, 2)
        Me.tabTraits.Name = "tabTraits"
        Me.tabTraits.ShowTabList = True
        Me.tabTraits.Size = New System.Drawing.Size(750, 344)
        Me.tabTraits.TabIndex = 0
        Me.tabTraits.TabsSpacing = 5
        Me.tabTraits.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.tabTraits.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        '
        'popupTabTraits
        '
        Me.popupTabTraits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popupTraitsTabsAtTop, Me.popupTraitsTabsAtBottom})
        Me.popupTabTraits.Name = "ContextMenuForTabs"
        Me.popupTabTraits.Size = New System.Drawing.Size(154, 48)
        '
        'popupTraitsTabsAtTop
        '
        Me.popupTraitsTabsAtTop.Image = CType(resources.GetObject("popupTraitsTabsAtTop.Image"), System.Drawing.Image)
        Me.popupTraitsTabsAtTop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.popupTraitsTabsAtTop.Name = "popupTraitsTabsAtTop"
        Me.popupTraitsTabsAtTop.Size = New System.Drawing.Size(153, 22)
        Me.popupTraitsTabsAtTop.Text = "Tabs at Top"
        '
        'popupTraitsTabsAtBottom
        '
        Me.popupTraitsTabsAtBottom.Image = CType(resources.GetObject("popupTraitsTabsAtBottom.Image"), System.Drawing.Image)
        Me.popupTraitsTabsAtBottom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.popupTraitsTabsAtBottom.Name = "popupTraitsTabsAtBottom"
        Me.popupTraitsTabsAtBottom.Size = New System.Drawing.Size(153, 22)
        Me.popupTraitsTabsAtBottom.Text = "Tabs at Bottom"
        '
        'tabAttributes
        '
        Me.tabAttributes.Controls.Add(Me.usrTraitAttributes)
        Me.tabAttributes.Location = New System.Drawing.Point(1, 24)
        Me.tabAttributes.Name = "tabAttributes"
        Me.tabAttributes.Padding = New System.Windows.Forms.Padding(2)
        Me.tabAttributes.Size = New System.Drawing.Size(748, 319)
        Me.tabAttributes.TabIndex = 0
        Me.tabAttributes.Text = "Attributes"
        '
        'usrTraitAttributes
        '
        Me.usrTraitAttributes.BorderWidths = 2
        Me.usrTraitAttributes.Character = Nothing
        Me.usrTraitAttributes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usrTraitAttributes.EasyDrag = False
        Me.usrTraitAttributes.Location = New System.Drawing.Point(2, 2)
        Me.usrTraitAttributes.Name = "usrTraitAttributes"
        Me.usrTraitAttributes.Size = New System.Drawing.Size(744, 315)
        Me.usrTraitAttributes.TabIndex = 0
        '
        'tabLanguages
        '
        Me.tabLanguages.Location = New System.Drawing.Point(1, 24)
        Me.tabLanguages.Name = "tabLanguages"
        Me.tabLanguages.Padding = New System.Windows.Forms.Padding(2)
        Me.tabLanguages.Size = New System.Drawing.Size(748, 319)
        Me.tabLanguages.TabIndex = 2
        Me.tabLanguages.Text = "Languages"
        '
        'tabCultures
        '
        Me.tabCultures.Location = New System.Drawing.Point(1, 24)
        Me.tabCultures.Name = "tabCultures"
        Me.tabCultures.Padding = New System.Windows.Forms.Padding(2)
        Me.tabCultures.Size = New System.Drawing.Size(748, 319)
        Me.tabCultures.TabIndex = 1
        Me.tabCultures.Text = "Cultural Familiarites"
        '
        'tabAdvantages
        '
        Me.tabAdvantages.Controls.Add(Me.usrTraits)
        Me.tabAdvantages.Location = New System.Drawing.Point(1, 24)
        Me.tabAdvantages.Name = "tabAdvantages"
        Me.tabAdvantages.Padding = New System.Windows.Forms.Padding(2)
        Me.tabAdvantages.Size = New System.Drawing.Size(748, 319)
        Me.tabAdvantages.TabIndex = 3
        Me.tabAdvantages.Text = "Advantages"
        '
        'usrTraits
        '
        Me.usrTraits.BackColor = System.Drawing.SystemColors.Window
        Me.usrTraits.BorderWidths = 2
        Me.usrTraits.Character = Nothing
        Me.usrTraits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usrTraits.IsEasyDrag = False
        Me.usrTraits.ItemType = 0
        Me.usrTraits.Location = New System.Drawing.Point(2, 2)
        Me.usrTraits.Name = "usrTraits"
        Me.usrTraits.ShowFilterPane = False
        Me.usrTraits.Size = New System.Drawing.Size(744, 315)
        Me.usrTraits.TabIndex = 0
        '
        'tabPerks
        '
        Me.tabPerks.Location = New System.Drawing.Point(1, 24)
        Me.tabPerks.Name = "tabPerks"
        Me.tabPerks.Padding = New System.Windows.Forms.Padding(2)
        Me.tabPerks.Size = New System.Drawing.Size(748, 319)
        Me.tabPerks.TabIndex = 4
        Me.tabPerks.Text = "Perks"
        '
        'tabDisadvantages
        '
        Me.tabDisadvantages.Location = New System.Drawing.Point(1, 24)
        Me.tabDisadvantages.Name = "tabDisadvantages"
        Me.tabDisadvantages.Padding = New System.Windows.Forms.Padding(2)
        Me.tabDisadvantages.Size = New System.Drawing.Size(748, 319)
        Me.tabDisadvantages.TabIndex = 5
        Me.tabDisadvantages.Text = "Disadvantages"
        '
        'tabQuirks
        '
        Me.tabQuirks.Location = New System.Drawing.Point(1, 24)
        Me.tabQuirks.Name = "tabQuirks"
        Me.tabQuirks.Padding = New System.Windows.Forms.Padding(2)
        Me.tabQuirks.Size = New System.Drawing.Size(748, 319)
        Me.tabQuirks.TabIndex = 6
        Me.tabQuirks.Text = "Quirks"
        '
        'tabFeatures
        '
        Me.tabFeatures.Location = New System.Drawing.Point(1, 24)
        Me.tabFeatures.Name = "tabFeatures"
        Me.tabFeatures.Padding = New System.Windows.Forms.Padding(2)
        Me.tabFeatures.Size = New System.Drawing.Size(748, 319)
        Me.tabFeatures.TabIndex = 11
        Me.tabFeatures.Text = "Features"
        '
        'tabSkills
        '
        Me.tabSkills.Location = New System.Drawing.Point(1, 24)
        Me.tabSkills.Name = "tabSkills"
        Me.tabSkills.Padding = New System.Windows.Forms.Padding(2)
        Me.tabSkills.Size = New System.Drawing.Size(748, 319)
        Me.tabSkills.TabIndex = 7
        Me.tabSkills.Text = "Skills"
        '
        'tabSpells
        '
        Me.tabSpells.Location = New System.Drawing.Point(1, 24)
        Me.tabSpells.Name = "tabSpells"
        Me.tabSpells.Padding = New System.Windows.Forms.Padding(2)
        Me.tabSpells.Size = New System.Drawing.Size(748, 319)
        Me.tabSpells.TabIndex = 8
        Me.tabSpells.Text = "Spells"
        '
        'tabEquipment
        '
        Me.tabEquipment.Location = New System.Drawing.Point(1, 24)
        Me.tabEquipment.Name = "tabEquipment"
        Me.tabEquipment.Padding = New System.Windows.Forms.Padding(2)
        Me.tabEquipment.Size = New System.Drawing.Size(748, 319)
        Me.tabEquipment.TabIndex = 9
        Me.tabEquipment.Text = "Equipment"
        '
        'tabTemplates
        '
        Me.tabTemplates.Location = New System.Drawing.Point(1, 24)
        Me.tabTemplates.Name = "tabTemplates"
        Me.tabTemplates.Padding = New System.Windows.Forms.Padding(2)
        Me.tabTemplates.Size = New System.Drawing.Size(748, 319)
        Me.tabTemplates.TabIndex = 10
        Me.tabTemplates.Text = "Templates"
        '
        'C1DockingTabPage4
        '
        Me.C1DockingTabPage4.Controls.Add(Me.splitSheetView)
        Me.C1DockingTabPage4.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage4.Name = "C1DockingTabPage4"
        Me.C1DockingTabPage4.Size = New System.Drawing.Size(754, 348)
        Me.C1DockingTabPage4.TabIndex = 2
        Me.C1DockingTabPage4.Text = "Sheet"
        '
        'splitSheetView
        '
        Me.splitSheetView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSheetView.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitSheetView.Location = New System.Drawing.Point(0, 0)
        Me.splitSheetView.Name = "splitSheetView"
        '
        'splitSheetView.Panel1
        '
        Me.splitSheetView.Panel1.Controls.Add(Me.usrSheetViewLibraryList)
        '
        'splitSheetView.Panel2
        '
        Me.splitSheetView.Panel2.Controls.Add(Me.splitPreview)
        Me.splitSheetView.Panel2.Controls.Add(Me.PreviewToolStrip)
        Me.splitSheetView.Size = New System.Drawing.Size(754, 348)
        Me.splitSheetView.SplitterDistance = 196
        Me.splitSheetView.TabIndex = 0
        '
        'usrSheetViewLibraryList
        '
        Me.usrSheetViewLibraryList.BackColor = System.Drawing.SystemColors.Control
        Me.usrSheetViewLibraryList.Character = Nothing
        Me.usrSheetViewLibraryList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usrSheetViewLibraryList.Location = New System.Drawing.Point(0, 0)
        Me.usrSheetViewLibraryList.Name = "usrSheetViewLibraryList"
        Me.usrSheetViewLibraryList.ShowFilterPane = True
        Me.usrSheetViewLibraryList.Size = New System.Drawing.Size(196, 348)
        Me.usrSheetViewLibraryList.TabIndex = 0
        Me.usrSheetViewLibraryList.TraitList = GCA5Engine.TraitTypes.All
        '
        'splitPreview
        '
        Me.splitPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitPreview.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitPreview.Location = New System.Drawing.Point(0, 0)
        Me.splitPreview.Name = "splitPreview"
        '
        'splitPreview.Panel1
        '
        Me.splitPreview.Panel1.Controls.Add(Me.C1PreviewThumbnailView1)
        '
        'splitPreview.Panel2
        '
        Me.splitPreview.Panel2.Controls.Add(Me.lblProblems)
        Me.splitPreview.Size = New System.Drawing.Size(554, 348)
        Me.splitPreview.SplitterDistance = 159
        Me.splitPreview.TabIndex = 1
        '
        'C1PreviewThumbnailView1
        '
        Me.C1PreviewThumbnailView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PreviewThumbnailView1.Location = New System.Drawing.Point(0, 0)
        Me.C1PreviewThumbnailView1.Name = "C1PreviewThumbnailView1"
        Me.C1PreviewThumbnailView1.Size = New System.Drawing.Size(159, 348)
        Me.C1PreviewThumbnailView1.TabIndex = 0
        Me.C1PreviewThumbnailView1.UseImageAsThumbnail = False
        '
        'lblProblems
        '
        Me.lblProblems.Enabled = False
        Me.lblProblems.Location = New System.Drawing.Point(0, 0)
        Me.lblProblems.Name = "lblProblems"
        Me.lblProblems.Size = New System.Drawing.Size(100, 23)
        Me.lblProblems.TabIndex = 0
        Me.lblProblems.Text = "Problems"
        Me.lblProblems.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblProblems.Visible = False
        '
        'PreviewToolStrip
        '
        Me.PreviewToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.PreviewToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitPreviewLibraryPane, Me.toolbitPreviewThumbsPane, Me.ToolStripSeparator19, Me.toolbitPreviewPrint, Me.toolbitPreviewPageSetup, Me.ToolStripSeparator29, Me.toolbitPreviewFacingPages, Me.toolbitPreviewSinglePage, Me.toolbitPreviewWholePage, Me.toolbitPreviewPageWidth, Me.ToolStripSeparator28, Me.toolbitPreviewZoomOut, Me.toolbitPreviewZoomText, Me.toolbitPreviewZoomIn, Me.ToolStripSeparator27, Me.toolbitPreviewFavorite, Me.ToolStripLabel1, Me.toolbitComboSheets, Me.toolbitPreviewEndEdit})
        Me.PreviewToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.PreviewToolStrip.Name = "PreviewToolStrip"
        Me.PreviewToolStrip.Size = New System.Drawing.Size(554, 31)
        Me.PreviewToolStrip.TabIndex = 2
        Me.PreviewToolStrip.Text = "ToolStrip1"
        Me.PreviewToolStrip.Visible = False
        '
        'toolbitPreviewLibraryPane
        '
        Me.toolbitPreviewLibraryPane.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewLibraryPane.Image = CType(resources.GetObject("toolbitPreviewLibraryPane.Image"), System.Drawing.Image)
        Me.toolbitPreviewLibraryPane.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewLibraryPane.Name = "toolbitPreviewLibraryPane"
        Me.toolbitPreviewLibraryPane.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewLibraryPane.Text = "Library Pane"
        '
        'toolbitPreviewThumbsPane
        '
        Me.toolbitPreviewThumbsPane.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewThumbsPane.Image = CType(resources.GetObject("toolbitPreviewThumbsPane.Image"), System.Drawing.Image)
        Me.toolbitPreviewThumbsPane.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewThumbsPane.Name = "toolbitPreviewThumbsPane"
        Me.toolbitPreviewThumbsPane.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewThumbsPane.Text = "Thumbnails Pane"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitPreviewPrint
        '
        Me.toolbitPreviewPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewPrint.Image = CType(resources.GetObject("toolbitPreviewPrint.Image"), System.Drawing.Image)
        Me.toolbitPreviewPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewPrint.Name = "toolbitPreviewPrint"
        Me.toolbitPreviewPrint.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewPrint.Text = "Print"
        '
        'toolbitPreviewPageSetup
        '
        Me.toolbitPreviewPageSetup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewPageSetup.Image = CType(resources.GetObject("toolbitPreviewPageSetup.Image"), System.Drawing.Image)
        Me.toolbitPreviewPageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewPageSetup.Name = "toolbitPreviewPageSetup"
        Me.toolbitPreviewPageSetup.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewPageSetup.Text = "Page Setup"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitPreviewFacingPages
        '
        Me.toolbitPreviewFacingPages.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewFacingPages.Image = My.Resources.Resources.alpha_24_view_two_pages
        Me.toolbitPreviewFacingPages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewFacingPages.Name = "toolbitPreviewFacingPages"
        Me.toolbitPreviewFacingPages.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewFacingPages.Text = "Facing Pages"
        '
        'toolbitPreviewSinglePage
        '
        Me.toolbitPreviewSinglePage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewSinglePage.Image = My.Resources.Resources.toolbit_24a_view_one_page
        Me.toolbitPreviewSinglePage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewSinglePage.Name = "toolbitPreviewSinglePage"
        Me.toolbitPreviewSinglePage.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewSinglePage.Text = "Single Page"
        '
        'toolbitPreviewWholePage
        '
        Me.toolbitPreviewWholePage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewWholePage.Image = My.Resources.Resources.alpha_24_view_fit_window
        Me.toolbitPreviewWholePage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewWholePage.Name = "toolbitPreviewWholePage"
        Me.toolbitPreviewWholePage.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewWholePage.Text = "View Whole Page"
        '
        'toolbitPreviewPageWidth
        '
        Me.toolbitPreviewPageWidth.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewPageWidth.Image = CType(resources.GetObject("toolbitPreviewPageWidth.Image"), System.Drawing.Image)
        Me.toolbitPreviewPageWidth.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewPageWidth.Name = "toolbitPreviewPageWidth"
        Me.toolbitPreviewPageWidth.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewPageWidth.Text = "View Page Width"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitPreviewZoomOut
        '
        Me.toolbitPreviewZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewZoomOut.Image = CType(resources.GetObject("toolbitPreviewZoomOut.Image"), System.Drawing.Image)
        Me.toolbitPreviewZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewZoomOut.Name = "toolbitPreviewZoomOut"
        Me.toolbitPreviewZoomOut.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewZoomOut.Text = "Zoom Out"
        '
        'toolbitPreviewZoomText
        '
        Me.toolbitPreviewZoomText.Name = "toolbitPreviewZoomText"
        Me.toolbitPreviewZoomText.Size = New System.Drawing.Size(39, 28)
        Me.toolbitPreviewZoomText.Text = "Zoom"
        '
        'toolbitPreviewZoomIn
        '
        Me.toolbitPreviewZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewZoomIn.Image = CType(resources.GetObject("toolbitPreviewZoomIn.Image"), System.Drawing.Image)
        Me.toolbitPreviewZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewZoomIn.Name = "toolbitPreviewZoomIn"
        Me.toolbitPreviewZoomIn.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewZoomIn.Text = "Zoom In"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitPreviewFavorite
        '
        Me.toolbitPreviewFavorite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreviewFavorite.Image = My.Resources.Resources.alpha_24_favorites
        Me.toolbitPreviewFavorite.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPreviewFavorite.Name = "toolbitPreviewFavorite"
        Me.toolbitPreviewFavorite.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPreviewFavorite.Text = "Favorite"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(36, 28)
        Me.ToolStripLabel1.Text = "Sheet"
        '
        'toolbitComboSheets
        '
        Me.toolbitComboSheets.AutoSize = False
        Me.toolbitComboSheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolbitComboSheets.Name = "toolbitComboSheets"
        Me.toolbitComboSheets.Size = New System.Drawing.Size(250, 23)
        Me.toolbitComboSheets.Sorted = True
        '
        'toolbitPreviewEndEdit
        '
        Me.toolbitPreviewEndEdit.Image = CType(resources.GetObject("toolbitPreviewEndEdit.Image"), System.Drawing.Image)
        Me.toolbitPreviewEndEdit.Name = "toolbitPreviewEndEdit"
        Me.toolbitPreviewEndEdit.Size = New System.Drawing.Size(95, 28)
        Me.toolbitPreviewEndEdit.Text = "End Editing"
        Me.toolbitPreviewEndEdit.Visible = False
        '
        'C1DockingTabPage5
        '
        Me.C1DockingTabPage5.Controls.Add(Me.partyDisplay)
        Me.C1DockingTabPage5.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage5.Name = "C1DockingTabPage5"
        Me.C1DockingTabPage5.Size = New System.Drawing.Size(754, 348)
        Me.C1DockingTabPage5.TabIndex = 3
        Me.C1DockingTabPage5.Text = "Party"
        '
        'partyDisplay
        '
        Me.partyDisplay.ConsoleManager = Nothing
        Me.partyDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.partyDisplay.Location = New System.Drawing.Point(0, 0)
        Me.partyDisplay.Name = "partyDisplay"
        Me.partyDisplay.Size = New System.Drawing.Size(754, 348)
        Me.partyDisplay.TabIndex = 0
        '
        'splitUsesAndInfo
        '
        Me.splitUsesAndInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitUsesAndInfo.Location = New System.Drawing.Point(0, 0)
        Me.splitUsesAndInfo.Name = "splitUsesAndInfo"
        '
        'splitUsesAndInfo.Panel1
        '
        Me.splitUsesAndInfo.Panel1.Controls.Add(Me.UsesManager)
        '
        'splitUsesAndInfo.Panel2
        '
        Me.splitUsesAndInfo.Panel2.Controls.Add(Me.splitViewInfoAndLog)
        Me.splitUsesAndInfo.Size = New System.Drawing.Size(243, 372)
        Me.splitUsesAndInfo.SplitterDistance = 81
        Me.splitUsesAndInfo.TabIndex = 4
        '
        'UsesManager
        '
        Me.UsesManager.BackColor = System.Drawing.SystemColors.ControlDark
        Me.UsesManager.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UsesManager.Location = New System.Drawing.Point(0, 0)
        Me.UsesManager.Name = "UsesManager"
        Me.UsesManager.Size = New System.Drawing.Size(81, 372)
        Me.UsesManager.TabIndex = 1
        '
        'splitViewInfoAndLog
        '
        Me.splitViewInfoAndLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitViewInfoAndLog.Location = New System.Drawing.Point(0, 0)
        Me.splitViewInfoAndLog.Name = "splitViewInfoAndLog"
        Me.splitViewInfoAndLog.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitViewInfoAndLog.Panel1
        '
        Me.splitViewInfoAndLog.Panel1.Controls.Add(Me.panelViewInfo)
        Me.splitViewInfoAndLog.Size = New System.Drawing.Size(158, 372)
        Me.splitViewInfoAndLog.SplitterDistance = 195
        Me.splitViewInfoAndLog.TabIndex = 3
        '
        'panelViewInfo
        '
        Me.panelViewInfo.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panelViewInfo.Controls.Add(Me.rtfViewInfo)
        Me.panelViewInfo.Controls.Add(Me.panelViewInfoHeader)
        Me.panelViewInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelViewInfo.Location = New System.Drawing.Point(0, 0)
        Me.panelViewInfo.Name = "panelViewInfo"
        Me.panelViewInfo.Size = New System.Drawing.Size(158, 195)
        Me.panelViewInfo.TabIndex = 2
        '
        'rtfViewInfo
        '
        Me.rtfViewInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfViewInfo.DetectUrls = False
        Me.rtfViewInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfViewInfo.Location = New System.Drawing.Point(0, 26)
        Me.rtfViewInfo.Name = "rtfViewInfo"
        Me.rtfViewInfo.ReadOnly = True
        Me.rtfViewInfo.Size = New System.Drawing.Size(158, 169)
        Me.rtfViewInfo.TabIndex = 1
        Me.rtfViewInfo.TabStop = False
        Me.rtfViewInfo.Text = "Welcome to GURPS Character Assistant 5!" & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'panelViewInfoHeader
        '
        Me.panelViewInfoHeader.Controls.Add(Me.btnInfoCopy)
        Me.panelViewInfoHeader.Controls.Add(Me.btnCloseViewInfo)
        Me.panelViewInfoHeader.Controls.Add(Me.labelViewInfoCaption)
        Me.panelViewInfoHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelViewInfoHeader.Location = New System.Drawing.Point(0, 0)
        Me.panelViewInfoHeader.Name = "panelViewInfoHeader"
        Me.panelViewInfoHeader.Size = New System.Drawing.Size(158, 26)
        Me.panelViewInfoHeader.TabIndex = 4
        '
        'btnInfoCopy
        '
        Me.btnInfoCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInfoCopy.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnInfoCopy.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnInfoCopy.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnInfoCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInfoCopy.Location = New System.Drawing.Point(77, 1)
        Me.btnInfoCopy.Name = "btnInfoCopy"
        Me.btnInfoCopy.Size = New System.Drawing.Size(55, 24)
        Me.btnInfoCopy.TabIndex = 5
        Me.btnInfoCopy.TabStop = False
        Me.btnInfoCopy.Text = "Copy"
        Me.btnInfoCopy.UseVisualStyleBackColor = True
        '
        'btnCloseViewInfo
        '
        Me.btnCloseViewInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseViewInfo.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCloseViewInfo.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCloseViewInfo.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnCloseViewInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCloseViewInfo.Location = New System.Drawing.Point(138, 1)
        Me.btnCloseViewInfo.Name = "btnCloseViewInfo"
        Me.btnCloseViewInfo.Size = New System.Drawing.Size(18, 24)
        Me.btnCloseViewInfo.TabIndex = 3
        Me.btnCloseViewInfo.TabStop = False
        Me.btnCloseViewInfo.Text = "X"
        Me.btnCloseViewInfo.UseVisualStyleBackColor = True
        '
        'labelViewInfoCaption
        '
        Me.labelViewInfoCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelViewInfoCaption.Location = New System.Drawing.Point(0, 0)
        Me.labelViewInfoCaption.Name = "labelViewInfoCaption"
        Me.labelViewInfoCaption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.labelViewInfoCaption.Size = New System.Drawing.Size(158, 26)
        Me.labelViewInfoCaption.TabIndex = 0
        Me.labelViewInfoCaption.Text = "Info"
        Me.labelViewInfoCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'usrLogPanel
        '
        Me.usrLogPanel.DebugPrintEntries = True
        Me.usrLogPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usrLogPanel.Location = New System.Drawing.Point(0, 0)
        Me.usrLogPanel.Name = "usrLogPanel"
        Me.usrLogPanel.Size = New System.Drawing.Size(1001, 98)
        Me.usrLogPanel.TabIndex = 0
        Me.usrLogPanel.TabStop = False
        Me.usrLogPanel.WordWrap = True
        '
        'tabCharacters
        '
        Me.tabCharacters.Animate = False
        Me.tabCharacters.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tabCharacters.CanCloseTabs = True
        Me.tabCharacters.CloseBox = C1.Win.C1Command.CloseBoxPositionEnum.ActivePage
        Me.tabCharacters.Controls.Add(Me.C1DockingTabPage1)
        Me.tabCharacters.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabCharacters.Enabled = False
        Me.tabCharacters.HotTrack = True
        Me.tabCharacters.ImageList = Me.CharTabsImages
        Me.tabCharacters.KeepClosedPages = False
        Me.tabCharacters.Location = New System.Drawing.Point(0, 0)
        Me.tabCharacters.Name = "tabCharacters"
        Me.tabCharacters.ShowTabList = True
        Me.tabCharacters.ShowToolTips = True
        Me.tabCharacters.Size = New System.Drawing.Size(1001, 25)
        Me.tabCharacters.TabIndex = 0
        Me.tabCharacters.TabsCanFocus = False
        Me.tabCharacters.TabSizeMode = C1.Win.C1Command.TabSizeModeEnum.FillToEnd
        Me.tabCharacters.TabsSpacing = 5
        Me.tabCharacters.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.tabCharacters.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.ImageIndex = 0
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(0, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1001, 0)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Characters Will Be Listed Here"
        '
        'CharTabsImages
        '
        Me.CharTabsImages.ImageStream = CType(resources.GetObject("CharTabsImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.CharTabsImages.TransparentColor = System.Drawing.Color.Transparent
        Me.CharTabsImages.Images.SetKeyName(0, "alpha_16_document-green.png")
        Me.CharTabsImages.Images.SetKeyName(1, "alpha_16_document-red.png")
        '
        'FileToolStrip
        '
        Me.FileToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.FileToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.FileToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitNew, Me.toolbitOpen, Me.toolbitSave, Me.ToolStripSeparator1, Me.toolbitClose, Me.ToolStripSeparator8, Me.toolbitExport, Me.ToolStripSeparator44, Me.toolbitPrint, Me.toolbitPreview, Me.ToolStripSeparator9, Me.toolbitLibrary, Me.ToolStripSeparator17, Me.toolbitOptions, Me.toolbitSheetOptions, Me.ToolStripSeparator11, Me.toolbitDisplayPrefs})
        Me.FileToolStrip.Location = New System.Drawing.Point(3, 0)
        Me.FileToolStrip.Name = "FileToolStrip"
        Me.FileToolStrip.Size = New System.Drawing.Size(428, 31)
        Me.FileToolStrip.TabIndex = 0
        '
        'toolbitNew
        '
        Me.toolbitNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitNew.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitNewDefault, Me.toolbitNewChoose})
        Me.toolbitNew.Image = CType(resources.GetObject("toolbitNew.Image"), System.Drawing.Image)
        Me.toolbitNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitNew.Name = "toolbitNew"
        Me.toolbitNew.Size = New System.Drawing.Size(40, 28)
        Me.toolbitNew.Text = "New"
        Me.toolbitNew.ToolTipText = "New"
        '
        'toolbitNewDefault
        '
        Me.toolbitNewDefault.Image = CType(resources.GetObject("toolbitNewDefault.Image"), System.Drawing.Image)
        Me.toolbitNewDefault.Name = "toolbitNewDefault"
        Me.toolbitNewDefault.Size = New System.Drawing.Size(207, 22)
        Me.toolbitNewDefault.Text = "New, with Default Library"
        '
        'toolbitNewChoose
        '
        Me.toolbitNewChoose.Image = CType(resources.GetObject("toolbitNewChoose.Image"), System.Drawing.Image)
        Me.toolbitNewChoose.Name = "toolbitNewChoose"
        Me.toolbitNewChoose.Size = New System.Drawing.Size(207, 22)
        Me.toolbitNewChoose.Text = "New, Choosing Library"
        '
        'toolbitOpen
        '
        Me.toolbitOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitOpen.Image = CType(resources.GetObject("toolbitOpen.Image"), System.Drawing.Image)
        Me.toolbitOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitOpen.Name = "toolbitOpen"
        Me.toolbitOpen.Size = New System.Drawing.Size(40, 28)
        Me.toolbitOpen.Text = "Open..."
        '
        'toolbitSave
        '
        Me.toolbitSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitSave.Image = CType(resources.GetObject("toolbitSave.Image"), System.Drawing.Image)
        Me.toolbitSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitSave.Name = "toolbitSave"
        Me.toolbitSave.Size = New System.Drawing.Size(28, 28)
        Me.toolbitSave.Text = "Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitClose
        '
        Me.toolbitClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitClose.Image = CType(resources.GetObject("toolbitClose.Image"), System.Drawing.Image)
        Me.toolbitClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitClose.Name = "toolbitClose"
        Me.toolbitClose.Size = New System.Drawing.Size(28, 28)
        Me.toolbitClose.Text = "Close"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitExport
        '
        Me.toolbitExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitExport.Image = CType(resources.GetObject("toolbitExport.Image"), System.Drawing.Image)
        Me.toolbitExport.Name = "toolbitExport"
        Me.toolbitExport.Size = New System.Drawing.Size(40, 28)
        Me.toolbitExport.Text = "Export"
        '
        'ToolStripSeparator44
        '
        Me.ToolStripSeparator44.Name = "ToolStripSeparator44"
        Me.ToolStripSeparator44.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitPrint
        '
        Me.toolbitPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPrint.Image = CType(resources.GetObject("toolbitPrint.Image"), System.Drawing.Image)
        Me.toolbitPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPrint.Name = "toolbitPrint"
        Me.toolbitPrint.Size = New System.Drawing.Size(40, 28)
        Me.toolbitPrint.Text = "Print"
        '
        'toolbitPreview
        '
        Me.toolbitPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPreview.Image = CType(resources.GetObject("toolbitPreview.Image"), System.Drawing.Image)
        Me.toolbitPreview.Name = "toolbitPreview"
        Me.toolbitPreview.Size = New System.Drawing.Size(40, 28)
        Me.toolbitPreview.Text = "Print Preview"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitLibrary
        '
        Me.toolbitLibrary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitLibrary.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitLibrary2, Me.toolbitCharLibrary, Me.ToolStripSeparator46, Me.toolbitReloadLibrary})
        Me.toolbitLibrary.Image = CType(resources.GetObject("toolbitLibrary.Image"), System.Drawing.Image)
        Me.toolbitLibrary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitLibrary.Name = "toolbitLibrary"
        Me.toolbitLibrary.Size = New System.Drawing.Size(40, 28)
        Me.toolbitLibrary.Text = "Manage Your Library..."
        '
        'toolbitLibrary2
        '
        Me.toolbitLibrary2.Image = CType(resources.GetObject("toolbitLibrary2.Image"), System.Drawing.Image)
        Me.toolbitLibrary2.Name = "toolbitLibrary2"
        Me.toolbitLibrary2.Size = New System.Drawing.Size(245, 22)
        Me.toolbitLibrary2.Text = "Manage Your Library"
        '
        'toolbitCharLibrary
        '
        Me.toolbitCharLibrary.Enabled = False
        Me.toolbitCharLibrary.Image = CType(resources.GetObject("toolbitCharLibrary.Image"), System.Drawing.Image)
        Me.toolbitCharLibrary.Name = "toolbitCharLibrary"
        Me.toolbitCharLibrary.Size = New System.Drawing.Size(245, 22)
        Me.toolbitCharLibrary.Text = "Reassign This Character's Library"
        Me.toolbitCharLibrary.Visible = False
        '
        'ToolStripSeparator46
        '
        Me.ToolStripSeparator46.Name = "ToolStripSeparator46"
        Me.ToolStripSeparator46.Size = New System.Drawing.Size(242, 6)
        '
        'toolbitReloadLibrary
        '
        Me.toolbitReloadLibrary.Image = My.Resources.Resources.alpha_24_books_resync
        Me.toolbitReloadLibrary.Name = "toolbitReloadLibrary"
        Me.toolbitReloadLibrary.Size = New System.Drawing.Size(245, 22)
        Me.toolbitReloadLibrary.Text = "Reload This Library"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitOptions
        '
        Me.toolbitOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitOptions.Image = CType(resources.GetObject("toolbitOptions.Image"), System.Drawing.Image)
        Me.toolbitOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitOptions.Name = "toolbitOptions"
        Me.toolbitOptions.Size = New System.Drawing.Size(28, 28)
        Me.toolbitOptions.Text = "Options..."
        '
        'toolbitSheetOptions
        '
        Me.toolbitSheetOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitSheetOptions.Image = CType(resources.GetObject("toolbitSheetOptions.Image"), System.Drawing.Image)
        Me.toolbitSheetOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitSheetOptions.Name = "toolbitSheetOptions"
        Me.toolbitSheetOptions.Size = New System.Drawing.Size(28, 28)
        Me.toolbitSheetOptions.Text = "Character Sheet Options..."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitDisplayPrefs
        '
        Me.toolbitDisplayPrefs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitDisplayPrefs.Image = My.Resources.Resources.alpha_24_spot_color
        Me.toolbitDisplayPrefs.Name = "toolbitDisplayPrefs"
        Me.toolbitDisplayPrefs.Size = New System.Drawing.Size(28, 28)
        Me.toolbitDisplayPrefs.Text = "System Colors"
        Me.toolbitDisplayPrefs.ToolTipText = "System Colors"
        '
        'SecondaryToolStrip
        '
        Me.SecondaryToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.SecondaryToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.SecondaryToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitCampaignLog, Me.toolbitCampaignSettings, Me.toolbitLoadoutManager, Me.toolbitTransformManager, Me.toolbitProtection, Me.toolbitAppearance, Me.toolbitPortrait, Me.toolbitNotes, Me.ToolStripSeparator15, Me.toolbitSearch, Me.toolbitUndelete})
        Me.SecondaryToolStrip.Location = New System.Drawing.Point(3, 31)
        Me.SecondaryToolStrip.Name = "SecondaryToolStrip"
        Me.SecondaryToolStrip.Size = New System.Drawing.Size(298, 31)
        Me.SecondaryToolStrip.TabIndex = 1
        '
        'toolbitCampaignLog
        '
        Me.toolbitCampaignLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitCampaignLog.Image = CType(resources.GetObject("toolbitCampaignLog.Image"), System.Drawing.Image)
        Me.toolbitCampaignLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitCampaignLog.Name = "toolbitCampaignLog"
        Me.toolbitCampaignLog.Size = New System.Drawing.Size(28, 28)
        Me.toolbitCampaignLog.Text = "Campaign Log"
        '
        'toolbitCampaignSettings
        '
        Me.toolbitCampaignSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitCampaignSettings.Image = CType(resources.GetObject("toolbitCampaignSettings.Image"), System.Drawing.Image)
        Me.toolbitCampaignSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitCampaignSettings.Name = "toolbitCampaignSettings"
        Me.toolbitCampaignSettings.Size = New System.Drawing.Size(28, 28)
        Me.toolbitCampaignSettings.Text = "Campaign Settings"
        '
        'toolbitLoadoutManager
        '
        Me.toolbitLoadoutManager.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitLoadoutManager.Image = CType(resources.GetObject("toolbitLoadoutManager.Image"), System.Drawing.Image)
        Me.toolbitLoadoutManager.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitLoadoutManager.Name = "toolbitLoadoutManager"
        Me.toolbitLoadoutManager.Size = New System.Drawing.Size(28, 28)
        Me.toolbitLoadoutManager.Text = "Loadout Manager"
        '
        'toolbitTransformManager
        '
        Me.toolbitTransformManager.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitTransformManager.Image = My.Resources.Resources.alpha_24_multiplicity
        Me.toolbitTransformManager.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitTransformManager.Name = "toolbitTransformManager"
        Me.toolbitTransformManager.Size = New System.Drawing.Size(28, 28)
        Me.toolbitTransformManager.Text = "Transform Manager"
        '
        'toolbitProtection
        '
        Me.toolbitProtection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitProtection.Image = CType(resources.GetObject("toolbitProtection.Image"), System.Drawing.Image)
        Me.toolbitProtection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitProtection.Name = "toolbitProtection"
        Me.toolbitProtection.Size = New System.Drawing.Size(28, 28)
        Me.toolbitProtection.Text = "Protection"
        '
        'toolbitAppearance
        '
        Me.toolbitAppearance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitAppearance.Image = CType(resources.GetObject("toolbitAppearance.Image"), System.Drawing.Image)
        Me.toolbitAppearance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitAppearance.Name = "toolbitAppearance"
        Me.toolbitAppearance.Size = New System.Drawing.Size(28, 28)
        Me.toolbitAppearance.Text = "Appearance"
        '
        'toolbitPortrait
        '
        Me.toolbitPortrait.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitPortrait.Image = CType(resources.GetObject("toolbitPortrait.Image"), System.Drawing.Image)
        Me.toolbitPortrait.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitPortrait.Name = "toolbitPortrait"
        Me.toolbitPortrait.Size = New System.Drawing.Size(28, 28)
        Me.toolbitPortrait.Text = "Portrait"
        '
        'toolbitNotes
        '
        Me.toolbitNotes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitNotes.Image = CType(resources.GetObject("toolbitNotes.Image"), System.Drawing.Image)
        Me.toolbitNotes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitNotes.Name = "toolbitNotes"
        Me.toolbitNotes.Size = New System.Drawing.Size(28, 28)
        Me.toolbitNotes.Text = "Notes"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitSearch
        '
        Me.toolbitSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitSearch.Image = CType(resources.GetObject("toolbitSearch.Image"), System.Drawing.Image)
        Me.toolbitSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitSearch.Name = "toolbitSearch"
        Me.toolbitSearch.Size = New System.Drawing.Size(28, 28)
        Me.toolbitSearch.Text = "Find Traits..."
        '
        'toolbitUndelete
        '
        Me.toolbitUndelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitUndelete.Image = CType(resources.GetObject("toolbitUndelete.Image"), System.Drawing.Image)
        Me.toolbitUndelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitUndelete.Name = "toolbitUndelete"
        Me.toolbitUndelete.Size = New System.Drawing.Size(28, 28)
        Me.toolbitUndelete.Text = "Recycle Bin..."
        '
        'DisplayToolStrip
        '
        Me.DisplayToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.DisplayToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.DisplayToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitShowHidden, Me.toolbitShowComponents, Me.toolbitShowDirty, Me.ToolStripSeparator33, Me.toolbitEasyDrag, Me.ToolStripSeparator25, Me.toolbitCompactMode, Me.toolbitClassicMode, Me.toolbitSheetMode, Me.toolbitConsoleMode})
        Me.DisplayToolStrip.Location = New System.Drawing.Point(3, 62)
        Me.DisplayToolStrip.Name = "DisplayToolStrip"
        Me.DisplayToolStrip.Size = New System.Drawing.Size(617, 31)
        Me.DisplayToolStrip.TabIndex = 3
        '
        'toolbitShowHidden
        '
        Me.toolbitShowHidden.Checked = True
        Me.toolbitShowHidden.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolbitShowHidden.Image = My.Resources.Resources.alpha_24_checkbox_ticked
        Me.toolbitShowHidden.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitShowHidden.Name = "toolbitShowHidden"
        Me.toolbitShowHidden.Size = New System.Drawing.Size(74, 28)
        Me.toolbitShowHidden.Text = "Hidden"
        Me.toolbitShowHidden.ToolTipText = "Show Hidden Traits"
        '
        'toolbitShowComponents
        '
        Me.toolbitShowComponents.Image = My.Resources.Resources.alpha_24_checkbox_clear
        Me.toolbitShowComponents.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitShowComponents.Name = "toolbitShowComponents"
        Me.toolbitShowComponents.Size = New System.Drawing.Size(104, 28)
        Me.toolbitShowComponents.Text = "Components"
        Me.toolbitShowComponents.ToolTipText = "Show Component Traits"
        '
        'toolbitShowDirty
        '
        Me.toolbitShowDirty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitShowDirty.Image = My.Resources.Resources.alpha_24_event_view
        Me.toolbitShowDirty.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitShowDirty.Name = "toolbitShowDirty"
        Me.toolbitShowDirty.Size = New System.Drawing.Size(28, 28)
        Me.toolbitShowDirty.Text = "Show Dirty"
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitEasyDrag
        '
        Me.toolbitEasyDrag.Image = My.Resources.Resources.alpha_24_checkbox_clear
        Me.toolbitEasyDrag.Name = "toolbitEasyDrag"
        Me.toolbitEasyDrag.Size = New System.Drawing.Size(117, 28)
        Me.toolbitEasyDrag.Text = "Easier Dragging"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitCompactMode
        '
        Me.toolbitCompactMode.Checked = True
        Me.toolbitCompactMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolbitCompactMode.Image = My.Resources.Resources.alpha_24_checkround_ticked
        Me.toolbitCompactMode.Name = "toolbitCompactMode"
        Me.toolbitCompactMode.Size = New System.Drawing.Size(73, 28)
        Me.toolbitCompactMode.Text = "Unified"
        Me.toolbitCompactMode.ToolTipText = "Switch to Unified View"
        '
        'toolbitClassicMode
        '
        Me.toolbitClassicMode.Image = My.Resources.Resources.alpha_24_checkround_clear
        Me.toolbitClassicMode.Name = "toolbitClassicMode"
        Me.toolbitClassicMode.Size = New System.Drawing.Size(71, 28)
        Me.toolbitClassicMode.Text = "Classic"
        Me.toolbitClassicMode.ToolTipText = "Switch to Classic View"
        '
        'toolbitSheetMode
        '
        Me.toolbitSheetMode.Image = My.Resources.Resources.alpha_24_checkround_clear
        Me.toolbitSheetMode.Name = "toolbitSheetMode"
        Me.toolbitSheetMode.Size = New System.Drawing.Size(64, 28)
        Me.toolbitSheetMode.Text = "Sheet"
        Me.toolbitSheetMode.ToolTipText = "Switch to Sheet View"
        '
        'toolbitConsoleMode
        '
        Me.toolbitConsoleMode.Image = My.Resources.Resources.alpha_24_checkround_clear
        Me.toolbitConsoleMode.Name = "toolbitConsoleMode"
        Me.toolbitConsoleMode.Size = New System.Drawing.Size(62, 28)
        Me.toolbitConsoleMode.Text = "Party"
        Me.toolbitConsoleMode.ToolTipText = "Switch to Party View"
        '
        'popupTraitBoxes
        '
        Me.popupTraitBoxes.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.popupTraitBoxes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickEdit, Me.mnurightclickModifiers, Me.mnuRightclickCollapse, Me.mnuRightClickConvertTemplate, Me.ToolStripSeparator18, Me.mnurightclickDelete, Me.ToolStripSeparator16, Me.mnuRightClickCopy, Me.mnuRightClickPaste, Me.ToolStripSeparator30, Me.mnuRightClickHighlight, Me.mnuRightClickGMSheet, Me.mnuRightClickBonuses, Me.mnuRightClickParent, Me.mnuRightClickComponent, Me.mnuRightClickLoadout, Me.ToolStripSeparator21, Me.mnuRightClickNeeds})
        Me.popupTraitBoxes.Name = "ContextMenuStrip1"
        Me.popupTraitBoxes.Size = New System.Drawing.Size(209, 448)
        '
        'mnuRightClickEdit
        '
        Me.mnuRightClickEdit.Image = CType(resources.GetObject("mnuRightClickEdit.Image"), System.Drawing.Image)
        Me.mnuRightClickEdit.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickEdit.Name = "mnuRightClickEdit"
        Me.mnuRightClickEdit.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickEdit.Text = "Edit"
        '
        'mnurightclickModifiers
        '
        Me.mnurightclickModifiers.Image = CType(resources.GetObject("mnurightclickModifiers.Image"), System.Drawing.Image)
        Me.mnurightclickModifiers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnurightclickModifiers.Name = "mnurightclickModifiers"
        Me.mnurightclickModifiers.Size = New System.Drawing.Size(208, 30)
        Me.mnurightclickModifiers.Text = "Modifiers"
        '
        'mnuRightclickCollapse
        '
        Me.mnuRightclickCollapse.Name = "mnuRightclickCollapse"
        Me.mnuRightclickCollapse.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightclickCollapse.Text = "Collapse/Expand"
        '
        'mnuRightClickConvertTemplate
        '
        Me.mnuRightClickConvertTemplate.Enabled = False
        Me.mnuRightClickConvertTemplate.Name = "mnuRightClickConvertTemplate"
        Me.mnuRightClickConvertTemplate.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickConvertTemplate.Text = "Convert to Parent/Child"
        Me.mnuRightClickConvertTemplate.Visible = False
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(205, 6)
        '
        'mnurightclickDelete
        '
        Me.mnurightclickDelete.Image = CType(resources.GetObject("mnurightclickDelete.Image"), System.Drawing.Image)
        Me.mnurightclickDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnurightclickDelete.Name = "mnurightclickDelete"
        Me.mnurightclickDelete.Size = New System.Drawing.Size(208, 30)
        Me.mnurightclickDelete.Text = "Delete"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(205, 6)
        '
        'mnuRightClickCopy
        '
        Me.mnuRightClickCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickCopyTraits, Me.mnuRightClickCopyMods})
        Me.mnuRightClickCopy.Image = My.Resources.Resources.alpha_24_copy
        Me.mnuRightClickCopy.Name = "mnuRightClickCopy"
        Me.mnuRightClickCopy.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickCopy.Text = "Copy"
        '
        'mnuRightClickCopyTraits
        '
        Me.mnuRightClickCopyTraits.Name = "mnuRightClickCopyTraits"
        Me.mnuRightClickCopyTraits.ShortcutKeyDisplayString = "Ctrl+C"
        Me.mnuRightClickCopyTraits.Size = New System.Drawing.Size(229, 22)
        Me.mnuRightClickCopyTraits.Text = "Copy Traits"
        '
        'mnuRightClickCopyMods
        '
        Me.mnuRightClickCopyMods.Name = "mnuRightClickCopyMods"
        Me.mnuRightClickCopyMods.ShortcutKeyDisplayString = "Ctrl+Shift+C"
        Me.mnuRightClickCopyMods.Size = New System.Drawing.Size(229, 22)
        Me.mnuRightClickCopyMods.Text = "Copy Modifiers"
        '
        'mnuRightClickPaste
        '
        Me.mnuRightClickPaste.Image = My.Resources.Resources.alpha_24_paste
        Me.mnuRightClickPaste.Name = "mnuRightClickPaste"
        Me.mnuRightClickPaste.ShortcutKeyDisplayString = "Ctrl+V"
        Me.mnuRightClickPaste.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickPaste.Text = "Paste"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(205, 6)
        '
        'mnuRightClickHighlight
        '
        Me.mnuRightClickHighlight.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickHighlightYellow, Me.mnuRightClickHighlightPink, Me.mnuRightClickHighlightMagenta, Me.mnuRightClickHighlightLime, Me.mnuRightClickHighlightCyan, Me.mnuRightClickHighlightRed, Me.mnuRightClickHighlightGreen, Me.mnuRightClickHighlightBlue, Me.ToolStripSeparator49, Me.mnuRightClickHighlightOn, Me.mnuRightClickHighlightOff})
        Me.mnuRightClickHighlight.Image = CType(resources.GetObject("mnuRightClickHighlight.Image"), System.Drawing.Image)
        Me.mnuRightClickHighlight.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickHighlight.Name = "mnuRightClickHighlight"
        Me.mnuRightClickHighlight.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickHighlight.Text = "Highlight"
        '
        'mnuRightClickHighlightYellow
        '
        Me.mnuRightClickHighlightYellow.Image = My.Resources.Resources.swatch_24_yellow
        Me.mnuRightClickHighlightYellow.Name = "mnuRightClickHighlightYellow"
        Me.mnuRightClickHighlightYellow.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightYellow.Text = "Yellow"
        '
        'mnuRightClickHighlightPink
        '
        Me.mnuRightClickHighlightPink.Image = My.Resources.Resources.swatch_24_pink
        Me.mnuRightClickHighlightPink.Name = "mnuRightClickHighlightPink"
        Me.mnuRightClickHighlightPink.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightPink.Text = "Pink"
        '
        'mnuRightClickHighlightMagenta
        '
        Me.mnuRightClickHighlightMagenta.Image = My.Resources.Resources.swatch_24_magenta
        Me.mnuRightClickHighlightMagenta.Name = "mnuRightClickHighlightMagenta"
        Me.mnuRightClickHighlightMagenta.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightMagenta.Text = "Magenta"
        '
        'mnuRightClickHighlightLime
        '
        Me.mnuRightClickHighlightLime.Image = My.Resources.Resources.swatch_24_lime
        Me.mnuRightClickHighlightLime.Name = "mnuRightClickHighlightLime"
        Me.mnuRightClickHighlightLime.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightLime.Text = "Lime"
        '
        'mnuRightClickHighlightCyan
        '
        Me.mnuRightClickHighlightCyan.Image = My.Resources.Resources.swatch_24_cyan
        Me.mnuRightClickHighlightCyan.Name = "mnuRightClickHighlightCyan"
        Me.mnuRightClickHighlightCyan.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightCyan.Text = "Cyan"
        '
        'mnuRightClickHighlightRed
        '
        Me.mnuRightClickHighlightRed.Image = My.Resources.Resources.swatch_24_red
        Me.mnuRightClickHighlightRed.Name = "mnuRightClickHighlightRed"
        Me.mnuRightClickHighlightRed.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightRed.Text = "Red"
        '
        'mnuRightClickHighlightGreen
        '
        Me.mnuRightClickHighlightGreen.Image = My.Resources.Resources.swatch_24_green
        Me.mnuRightClickHighlightGreen.Name = "mnuRightClickHighlightGreen"
        Me.mnuRightClickHighlightGreen.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightGreen.Text = "Green"
        '
        'mnuRightClickHighlightBlue
        '
        Me.mnuRightClickHighlightBlue.Image = My.Resources.Resources.swatch_24_blue
        Me.mnuRightClickHighlightBlue.Name = "mnuRightClickHighlightBlue"
        Me.mnuRightClickHighlightBlue.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightBlue.Text = "Blue"
        '
        'ToolStripSeparator49
        '
        Me.ToolStripSeparator49.Name = "ToolStripSeparator49"
        Me.ToolStripSeparator49.Size = New System.Drawing.Size(118, 6)
        '
        'mnuRightClickHighlightOn
        '
        Me.mnuRightClickHighlightOn.Enabled = False
        Me.mnuRightClickHighlightOn.Image = CType(resources.GetObject("mnuRightClickHighlightOn.Image"), System.Drawing.Image)
        Me.mnuRightClickHighlightOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickHighlightOn.Name = "mnuRightClickHighlightOn"
        Me.mnuRightClickHighlightOn.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightOn.Text = "On"
        Me.mnuRightClickHighlightOn.Visible = False
        '
        'mnuRightClickHighlightOff
        '
        Me.mnuRightClickHighlightOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickHighlightOff.Name = "mnuRightClickHighlightOff"
        Me.mnuRightClickHighlightOff.Size = New System.Drawing.Size(121, 22)
        Me.mnuRightClickHighlightOff.Text = "None"
        '
        'mnuRightClickGMSheet
        '
        Me.mnuRightClickGMSheet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickGMSheetOn, Me.mnuRightClickGMSheetOff})
        Me.mnuRightClickGMSheet.Image = CType(resources.GetObject("mnuRightClickGMSheet.Image"), System.Drawing.Image)
        Me.mnuRightClickGMSheet.Name = "mnuRightClickGMSheet"
        Me.mnuRightClickGMSheet.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickGMSheet.Text = "GM Sheet"
        '
        'mnuRightClickGMSheetOn
        '
        Me.mnuRightClickGMSheetOn.Image = CType(resources.GetObject("mnuRightClickGMSheetOn.Image"), System.Drawing.Image)
        Me.mnuRightClickGMSheetOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickGMSheetOn.Name = "mnuRightClickGMSheetOn"
        Me.mnuRightClickGMSheetOn.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickGMSheetOn.Text = "Include"
        '
        'mnuRightClickGMSheetOff
        '
        Me.mnuRightClickGMSheetOff.Image = CType(resources.GetObject("mnuRightClickGMSheetOff.Image"), System.Drawing.Image)
        Me.mnuRightClickGMSheetOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickGMSheetOff.Name = "mnuRightClickGMSheetOff"
        Me.mnuRightClickGMSheetOff.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickGMSheetOff.Text = "Exclude"
        '
        'mnuRightClickBonuses
        '
        Me.mnuRightClickBonuses.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickBonusesOn, Me.mnuRightClickBonusesOff})
        Me.mnuRightClickBonuses.Name = "mnuRightClickBonuses"
        Me.mnuRightClickBonuses.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickBonuses.Text = "Active/Inactive"
        '
        'mnuRightClickBonusesOn
        '
        Me.mnuRightClickBonusesOn.Image = CType(resources.GetObject("mnuRightClickBonusesOn.Image"), System.Drawing.Image)
        Me.mnuRightClickBonusesOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickBonusesOn.Name = "mnuRightClickBonusesOn"
        Me.mnuRightClickBonusesOn.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickBonusesOn.Text = "Active"
        '
        'mnuRightClickBonusesOff
        '
        Me.mnuRightClickBonusesOff.Image = CType(resources.GetObject("mnuRightClickBonusesOff.Image"), System.Drawing.Image)
        Me.mnuRightClickBonusesOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickBonusesOff.Name = "mnuRightClickBonusesOff"
        Me.mnuRightClickBonusesOff.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickBonusesOff.Text = "Inactive"
        '
        'mnuRightClickParent
        '
        Me.mnuRightClickParent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickParentAddTo, Me.mnuRightClickParentRemoveFrom, Me.ToolStripSeparator31, Me.mnuRightClickParentAddFlag, Me.mnuRightClickParentRemoveFlag})
        Me.mnuRightClickParent.Image = CType(resources.GetObject("mnuRightClickParent.Image"), System.Drawing.Image)
        Me.mnuRightClickParent.Name = "mnuRightClickParent"
        Me.mnuRightClickParent.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickParent.Text = "Parent/Child"
        '
        'mnuRightClickParentAddTo
        '
        Me.mnuRightClickParentAddTo.Image = CType(resources.GetObject("mnuRightClickParentAddTo.Image"), System.Drawing.Image)
        Me.mnuRightClickParentAddTo.Name = "mnuRightClickParentAddTo"
        Me.mnuRightClickParentAddTo.Size = New System.Drawing.Size(183, 22)
        Me.mnuRightClickParentAddTo.Text = "Add to Parent"
        '
        'mnuRightClickParentRemoveFrom
        '
        Me.mnuRightClickParentRemoveFrom.Image = CType(resources.GetObject("mnuRightClickParentRemoveFrom.Image"), System.Drawing.Image)
        Me.mnuRightClickParentRemoveFrom.Name = "mnuRightClickParentRemoveFrom"
        Me.mnuRightClickParentRemoveFrom.Size = New System.Drawing.Size(183, 22)
        Me.mnuRightClickParentRemoveFrom.Text = "Remove from Parent"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(180, 6)
        '
        'mnuRightClickParentAddFlag
        '
        Me.mnuRightClickParentAddFlag.Name = "mnuRightClickParentAddFlag"
        Me.mnuRightClickParentAddFlag.Size = New System.Drawing.Size(183, 22)
        Me.mnuRightClickParentAddFlag.Text = "Mark as Parent"
        '
        'mnuRightClickParentRemoveFlag
        '
        Me.mnuRightClickParentRemoveFlag.Name = "mnuRightClickParentRemoveFlag"
        Me.mnuRightClickParentRemoveFlag.Size = New System.Drawing.Size(183, 22)
        Me.mnuRightClickParentRemoveFlag.Text = "Unmark as Parent"
        '
        'mnuRightClickComponent
        '
        Me.mnuRightClickComponent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickComponentEnable, Me.mnuRightClickComponentDisable})
        Me.mnuRightClickComponent.Name = "mnuRightClickComponent"
        Me.mnuRightClickComponent.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickComponent.Text = "Component"
        '
        'mnuRightClickComponentEnable
        '
        Me.mnuRightClickComponentEnable.Image = CType(resources.GetObject("mnuRightClickComponentEnable.Image"), System.Drawing.Image)
        Me.mnuRightClickComponentEnable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickComponentEnable.Name = "mnuRightClickComponentEnable"
        Me.mnuRightClickComponentEnable.Size = New System.Drawing.Size(112, 22)
        Me.mnuRightClickComponentEnable.Text = "Enable"
        '
        'mnuRightClickComponentDisable
        '
        Me.mnuRightClickComponentDisable.Image = CType(resources.GetObject("mnuRightClickComponentDisable.Image"), System.Drawing.Image)
        Me.mnuRightClickComponentDisable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickComponentDisable.Name = "mnuRightClickComponentDisable"
        Me.mnuRightClickComponentDisable.Size = New System.Drawing.Size(112, 22)
        Me.mnuRightClickComponentDisable.Text = "Disable"
        '
        'mnuRightClickLoadout
        '
        Me.mnuRightClickLoadout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickLoadoutAdd, Me.mnuRightClickLoadoutRemove, Me.ToolStripSeparator48, Me.mnuRightClickLoadoutAddTo})
        Me.mnuRightClickLoadout.Image = My.Resources.Resources.alpha_24_box_open
        Me.mnuRightClickLoadout.Name = "mnuRightClickLoadout"
        Me.mnuRightClickLoadout.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickLoadout.Text = "Loadout"
        '
        'mnuRightClickLoadoutAdd
        '
        Me.mnuRightClickLoadoutAdd.Image = My.Resources.Resources.alpha_24_plus
        Me.mnuRightClickLoadoutAdd.Name = "mnuRightClickLoadoutAdd"
        Me.mnuRightClickLoadoutAdd.Size = New System.Drawing.Size(189, 22)
        Me.mnuRightClickLoadoutAdd.Text = "Add to Current"
        '
        'mnuRightClickLoadoutRemove
        '
        Me.mnuRightClickLoadoutRemove.Image = My.Resources.Resources.alpha_24_minus
        Me.mnuRightClickLoadoutRemove.Name = "mnuRightClickLoadoutRemove"
        Me.mnuRightClickLoadoutRemove.Size = New System.Drawing.Size(189, 22)
        Me.mnuRightClickLoadoutRemove.Text = "Remove from Current"
        '
        'ToolStripSeparator48
        '
        Me.ToolStripSeparator48.Name = "ToolStripSeparator48"
        Me.ToolStripSeparator48.Size = New System.Drawing.Size(186, 6)
        Me.ToolStripSeparator48.Visible = False
        '
        'mnuRightClickLoadoutAddTo
        '
        Me.mnuRightClickLoadoutAddTo.Name = "mnuRightClickLoadoutAddTo"
        Me.mnuRightClickLoadoutAddTo.Size = New System.Drawing.Size(189, 22)
        Me.mnuRightClickLoadoutAddTo.Text = "Add To"
        Me.mnuRightClickLoadoutAddTo.Visible = False
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(205, 6)
        '
        'mnuRightClickNeeds
        '
        Me.mnuRightClickNeeds.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickNeedsCheckAll, Me.mnuRightClickNeedsCheckSelected})
        Me.mnuRightClickNeeds.Name = "mnuRightClickNeeds"
        Me.mnuRightClickNeeds.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickNeeds.Text = "Needs"
        '
        'mnuRightClickNeedsCheckAll
        '
        Me.mnuRightClickNeedsCheckAll.Name = "mnuRightClickNeedsCheckAll"
        Me.mnuRightClickNeedsCheckAll.Size = New System.Drawing.Size(154, 22)
        Me.mnuRightClickNeedsCheckAll.Text = "Check All"
        '
        'mnuRightClickNeedsCheckSelected
        '
        Me.mnuRightClickNeedsCheckSelected.Name = "mnuRightClickNeedsCheckSelected"
        Me.mnuRightClickNeedsCheckSelected.Size = New System.Drawing.Size(154, 22)
        Me.mnuRightClickNeedsCheckSelected.Text = "Check Selected"
        '
        'MenuStripMain
        '
        Me.MenuStripMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFile, Me.menuEdit, Me.menuTraits, Me.menuCharacter, Me.menuParty, Me.menuView, Me.menuTools, Me.menuHelp})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(1001, 24)
        Me.MenuStripMain.TabIndex = 3
        Me.MenuStripMain.Text = "MenuStrip1"
        '
        'menuFile
        '
        Me.menuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFileNew, Me.mnuFileNewChoose, Me.menuFileOpen, Me.menuFileMRUItems, Me.menuFileClose, Me.menuFileCloseAll, Me.toolStripSeparator2, Me.menuFileSave, Me.menuFileSaveAs, Me.menuFileSaveAsTemplate, Me.menuFileSaveAll, Me.ToolStripSeparator34, Me.menuFileLibrary, Me.toolStripSeparator3, Me.menuFilePrint, Me.menuFilePreview, Me.PrintSetupToolStripMenuItem, Me.menuFilePageSetup, Me.ToolStripSeparator43, Me.menuFileExport, Me.ToolStripSeparator22, Me.menuFileExit})
        Me.menuFile.Name = "menuFile"
        Me.menuFile.Size = New System.Drawing.Size(37, 20)
        Me.menuFile.Text = "&File"
        '
        'menuFileNew
        '
        Me.menuFileNew.Image = CType(resources.GetObject("menuFileNew.Image"), System.Drawing.Image)
        Me.menuFileNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuFileNew.Name = "menuFileNew"
        Me.menuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.menuFileNew.Size = New System.Drawing.Size(203, 22)
        Me.menuFileNew.Text = "&New"
        '
        'mnuFileNewChoose
        '
        Me.mnuFileNewChoose.Image = CType(resources.GetObject("mnuFileNewChoose.Image"), System.Drawing.Image)
        Me.mnuFileNewChoose.Name = "mnuFileNewChoose"
        Me.mnuFileNewChoose.Size = New System.Drawing.Size(203, 22)
        Me.mnuFileNewChoose.Text = "New, Choosing Library..."
        '
        'menuFileOpen
        '
        Me.menuFileOpen.Image = CType(resources.GetObject("menuFileOpen.Image"), System.Drawing.Image)
        Me.menuFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuFileOpen.Name = "menuFileOpen"
        Me.menuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.menuFileOpen.Size = New System.Drawing.Size(203, 22)
        Me.menuFileOpen.Text = "&Open"
        '
        'menuFileMRUItems
        '
        Me.menuFileMRUItems.Enabled = False
        Me.menuFileMRUItems.Name = "menuFileMRUItems"
        Me.menuFileMRUItems.Size = New System.Drawing.Size(203, 22)
        Me.menuFileMRUItems.Text = "Open Recent File"
        '
        'menuFileClose
        '
        Me.menuFileClose.Image = CType(resources.GetObject("menuFileClose.Image"), System.Drawing.Image)
        Me.menuFileClose.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuFileClose.Name = "menuFileClose"
        Me.menuFileClose.Size = New System.Drawing.Size(203, 22)
        Me.menuFileClose.Text = "&Close"
        '
        'menuFileCloseAll
        '
        Me.menuFileCloseAll.Image = CType(resources.GetObject("menuFileCloseAll.Image"), System.Drawing.Image)
        Me.menuFileCloseAll.Name = "menuFileCloseAll"
        Me.menuFileCloseAll.Size = New System.Drawing.Size(203, 22)
        Me.menuFileCloseAll.Text = "Close All"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(200, 6)
        '
        'menuFileSave
        '
        Me.menuFileSave.Image = CType(resources.GetObject("menuFileSave.Image"), System.Drawing.Image)
        Me.menuFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuFileSave.Name = "menuFileSave"
        Me.menuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.menuFileSave.Size = New System.Drawing.Size(203, 22)
        Me.menuFileSave.Text = "&Save"
        '
        'menuFileSaveAs
        '
        Me.menuFileSaveAs.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuFileSaveAs.Name = "menuFileSaveAs"
        Me.menuFileSaveAs.Size = New System.Drawing.Size(203, 22)
        Me.menuFileSaveAs.Text = "Save &As"
        '
        'menuFileSaveAsTemplate
        '
        Me.menuFileSaveAsTemplate.Name = "menuFileSaveAsTemplate"
        Me.menuFileSaveAsTemplate.Size = New System.Drawing.Size(203, 22)
        Me.menuFileSaveAsTemplate.Text = "Save as Template"
        '
        'menuFileSaveAll
        '
        Me.menuFileSaveAll.Image = CType(resources.GetObject("menuFileSaveAll.Image"), System.Drawing.Image)
        Me.menuFileSaveAll.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuFileSaveAll.Name = "menuFileSaveAll"
        Me.menuFileSaveAll.Size = New System.Drawing.Size(203, 22)
        Me.menuFileSaveAll.Text = "Save All"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(200, 6)
        '
        'menuFileLibrary
        '
        Me.menuFileLibrary.Image = CType(resources.GetObject("menuFileLibrary.Image"), System.Drawing.Image)
        Me.menuFileLibrary.Name = "menuFileLibrary"
        Me.menuFileLibrary.Size = New System.Drawing.Size(203, 22)
        Me.menuFileLibrary.Text = "Manage Your &Library..."
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(200, 6)
        '
        'menuFilePrint
        '
        Me.menuFilePrint.Image = CType(resources.GetObject("menuFilePrint.Image"), System.Drawing.Image)
        Me.menuFilePrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuFilePrint.Name = "menuFilePrint"
        Me.menuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.menuFilePrint.Size = New System.Drawing.Size(203, 22)
        Me.menuFilePrint.Text = "&Print..."
        '
        'menuFilePreview
        '
        Me.menuFilePreview.Image = CType(resources.GetObject("menuFilePreview.Image"), System.Drawing.Image)
        Me.menuFilePreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuFilePreview.Name = "menuFilePreview"
        Me.menuFilePreview.Size = New System.Drawing.Size(203, 22)
        Me.menuFilePreview.Text = "Print Pre&view"
        '
        'PrintSetupToolStripMenuItem
        '
        Me.PrintSetupToolStripMenuItem.Enabled = False
        Me.PrintSetupToolStripMenuItem.Name = "PrintSetupToolStripMenuItem"
        Me.PrintSetupToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.PrintSetupToolStripMenuItem.Text = "Print Se&tup..."
        '
        'menuFilePageSetup
        '
        Me.menuFilePageSetup.Image = CType(resources.GetObject("menuFilePageSetup.Image"), System.Drawing.Image)
        Me.menuFilePageSetup.Name = "menuFilePageSetup"
        Me.menuFilePageSetup.Size = New System.Drawing.Size(203, 22)
        Me.menuFilePageSetup.Text = "Page Setup..."
        '
        'ToolStripSeparator43
        '
        Me.ToolStripSeparator43.Name = "ToolStripSeparator43"
        Me.ToolStripSeparator43.Size = New System.Drawing.Size(200, 6)
        '
        'menuFileExport
        '
        Me.menuFileExport.Image = CType(resources.GetObject("menuFileExport.Image"), System.Drawing.Image)
        Me.menuFileExport.Name = "menuFileExport"
        Me.menuFileExport.Size = New System.Drawing.Size(203, 22)
        Me.menuFileExport.Text = "Export..."
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(200, 6)
        '
        'menuFileExit
        '
        Me.menuFileExit.Name = "menuFileExit"
        Me.menuFileExit.Size = New System.Drawing.Size(203, 22)
        Me.menuFileExit.Text = "E&xit"
        '
        'menuEdit
        '
        Me.menuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.toolStripSeparator5, Me.menuEditCut, Me.menuEditCopy, Me.menuEditPaste, Me.toolStripSeparator6, Me.SelectAllToolStripMenuItem})
        Me.menuEdit.Enabled = False
        Me.menuEdit.Name = "menuEdit"
        Me.menuEdit.Size = New System.Drawing.Size(39, 20)
        Me.menuEdit.Text = "&Edit"
        Me.menuEdit.Visible = False
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.UndoToolStripMenuItem.Text = "&Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.RedoToolStripMenuItem.Text = "&Redo"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(141, 6)
        '
        'menuEditCut
        '
        Me.menuEditCut.Image = CType(resources.GetObject("menuEditCut.Image"), System.Drawing.Image)
        Me.menuEditCut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuEditCut.Name = "menuEditCut"
        Me.menuEditCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.menuEditCut.Size = New System.Drawing.Size(144, 22)
        Me.menuEditCut.Text = "Cu&t"
        '
        'menuEditCopy
        '
        Me.menuEditCopy.Image = CType(resources.GetObject("menuEditCopy.Image"), System.Drawing.Image)
        Me.menuEditCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuEditCopy.Name = "menuEditCopy"
        Me.menuEditCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.menuEditCopy.Size = New System.Drawing.Size(144, 22)
        Me.menuEditCopy.Text = "&Copy"
        '
        'menuEditPaste
        '
        Me.menuEditPaste.Image = CType(resources.GetObject("menuEditPaste.Image"), System.Drawing.Image)
        Me.menuEditPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuEditPaste.Name = "menuEditPaste"
        Me.menuEditPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.menuEditPaste.Size = New System.Drawing.Size(144, 22)
        Me.menuEditPaste.Text = "&Paste"
        '
        'toolStripSeparator6
        '
        Me.toolStripSeparator6.Name = "toolStripSeparator6"
        Me.toolStripSeparator6.Size = New System.Drawing.Size(141, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'menuTraits
        '
        Me.menuTraits.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsEdit, Me.mnuTraitsModifiers, Me.mnuTraitsCollapse, Me.mnuTraitsConvertTemplate, Me.ToolStripSeparator36, Me.mnuTraitsDelete, Me.ToolStripSeparator37, Me.mnuTraitsCopy, Me.mnuTraitsPaste, Me.ToolStripSeparator38, Me.mnuTraitsHighlight, Me.mnuTraitsGMSheet, Me.mnuTraitsBonuses, Me.mnuTraitsParent, Me.mnuTraitsComponent, Me.mnuTraitsLoadout, Me.ToolStripSeparator40, Me.mnuTraitsNeeds})
        Me.menuTraits.Name = "menuTraits"
        Me.menuTraits.Size = New System.Drawing.Size(46, 20)
        Me.menuTraits.Text = "Traits"
        '
        'mnuTraitsEdit
        '
        Me.mnuTraitsEdit.Image = CType(resources.GetObject("mnuTraitsEdit.Image"), System.Drawing.Image)
        Me.mnuTraitsEdit.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsEdit.Name = "mnuTraitsEdit"
        Me.mnuTraitsEdit.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsEdit.Text = "Edit"
        '
        'mnuTraitsModifiers
        '
        Me.mnuTraitsModifiers.Image = CType(resources.GetObject("mnuTraitsModifiers.Image"), System.Drawing.Image)
        Me.mnuTraitsModifiers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuTraitsModifiers.Name = "mnuTraitsModifiers"
        Me.mnuTraitsModifiers.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsModifiers.Text = "Modifiers"
        '
        'mnuTraitsCollapse
        '
        Me.mnuTraitsCollapse.Name = "mnuTraitsCollapse"
        Me.mnuTraitsCollapse.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsCollapse.Text = "Collapse/Expand"
        '
        'mnuTraitsConvertTemplate
        '
        Me.mnuTraitsConvertTemplate.Enabled = False
        Me.mnuTraitsConvertTemplate.Name = "mnuTraitsConvertTemplate"
        Me.mnuTraitsConvertTemplate.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsConvertTemplate.Text = "Convert to Parent/Child"
        Me.mnuTraitsConvertTemplate.Visible = False
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTraitsDelete
        '
        Me.mnuTraitsDelete.Image = CType(resources.GetObject("mnuTraitsDelete.Image"), System.Drawing.Image)
        Me.mnuTraitsDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsDelete.Name = "mnuTraitsDelete"
        Me.mnuTraitsDelete.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsDelete.Text = "Delete"
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        Me.ToolStripSeparator37.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTraitsCopy
        '
        Me.mnuTraitsCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsCopyTraits, Me.mnuTraitsCopyMods})
        Me.mnuTraitsCopy.Image = CType(resources.GetObject("mnuTraitsCopy.Image"), System.Drawing.Image)
        Me.mnuTraitsCopy.Name = "mnuTraitsCopy"
        Me.mnuTraitsCopy.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsCopy.Text = "Copy"
        '
        'mnuTraitsCopyTraits
        '
        Me.mnuTraitsCopyTraits.Name = "mnuTraitsCopyTraits"
        Me.mnuTraitsCopyTraits.ShortcutKeyDisplayString = "Ctrl+C"
        Me.mnuTraitsCopyTraits.Size = New System.Drawing.Size(229, 22)
        Me.mnuTraitsCopyTraits.Text = "Copy Traits"
        '
        'mnuTraitsCopyMods
        '
        Me.mnuTraitsCopyMods.Name = "mnuTraitsCopyMods"
        Me.mnuTraitsCopyMods.ShortcutKeyDisplayString = "Ctrl+Shift+C"
        Me.mnuTraitsCopyMods.Size = New System.Drawing.Size(229, 22)
        Me.mnuTraitsCopyMods.Text = "Copy Modifiers"
        '
        'mnuTraitsPaste
        '
        Me.mnuTraitsPaste.Image = CType(resources.GetObject("mnuTraitsPaste.Image"), System.Drawing.Image)
        Me.mnuTraitsPaste.Name = "mnuTraitsPaste"
        Me.mnuTraitsPaste.ShortcutKeyDisplayString = "Ctrl+V"
        Me.mnuTraitsPaste.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsPaste.Text = "Paste"
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTraitsHighlight
        '
        Me.mnuTraitsHighlight.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsHighlightYellow, Me.mnuTraitsHighlightPink, Me.mnuTraitsHighlightMagenta, Me.mnuTraitsHighlightLime, Me.mnuTraitsHighlightCyan, Me.mnuTraitsHighlightRed, Me.mnuTraitsHighlightGreen, Me.mnuTraitsHighlightBlue, Me.ToolStripSeparator50, Me.mnuTraitsHighlightOn, Me.mnuTraitsHighlightOff})
        Me.mnuTraitsHighlight.Image = CType(resources.GetObject("mnuTraitsHighlight.Image"), System.Drawing.Image)
        Me.mnuTraitsHighlight.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsHighlight.Name = "mnuTraitsHighlight"
        Me.mnuTraitsHighlight.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsHighlight.Text = "Highlight"
        '
        'mnuTraitsHighlightYellow
        '
        Me.mnuTraitsHighlightYellow.Image = My.Resources.Resources.swatch_24_yellow
        Me.mnuTraitsHighlightYellow.Name = "mnuTraitsHighlightYellow"
        Me.mnuTraitsHighlightYellow.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightYellow.Text = "Yellow"
        '
        'mnuTraitsHighlightPink
        '
        Me.mnuTraitsHighlightPink.Image = My.Resources.Resources.swatch_24_pink
        Me.mnuTraitsHighlightPink.Name = "mnuTraitsHighlightPink"
        Me.mnuTraitsHighlightPink.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightPink.Text = "Pink"
        '
        'mnuTraitsHighlightMagenta
        '
        Me.mnuTraitsHighlightMagenta.Image = My.Resources.Resources.swatch_24_magenta
        Me.mnuTraitsHighlightMagenta.Name = "mnuTraitsHighlightMagenta"
        Me.mnuTraitsHighlightMagenta.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightMagenta.Text = "Magenta"
        '
        'mnuTraitsHighlightLime
        '
        Me.mnuTraitsHighlightLime.Image = My.Resources.Resources.swatch_24_lime
        Me.mnuTraitsHighlightLime.Name = "mnuTraitsHighlightLime"
        Me.mnuTraitsHighlightLime.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightLime.Text = "Lime"
        '
        'mnuTraitsHighlightCyan
        '
        Me.mnuTraitsHighlightCyan.Image = My.Resources.Resources.swatch_24_cyan
        Me.mnuTraitsHighlightCyan.Name = "mnuTraitsHighlightCyan"
        Me.mnuTraitsHighlightCyan.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightCyan.Text = "Cyan"
        '
        'mnuTraitsHighlightRed
        '
        Me.mnuTraitsHighlightRed.Image = My.Resources.Resources.swatch_24_red
        Me.mnuTraitsHighlightRed.Name = "mnuTraitsHighlightRed"
        Me.mnuTraitsHighlightRed.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightRed.Text = "Red"
        '
        'mnuTraitsHighlightGreen
        '
        Me.mnuTraitsHighlightGreen.Image = My.Resources.Resources.swatch_24_green
        Me.mnuTraitsHighlightGreen.Name = "mnuTraitsHighlightGreen"
        Me.mnuTraitsHighlightGreen.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightGreen.Text = "Green"
        '
        'mnuTraitsHighlightBlue
        '
        Me.mnuTraitsHighlightBlue.Image = My.Resources.Resources.swatch_24_blue
        Me.mnuTraitsHighlightBlue.Name = "mnuTraitsHighlightBlue"
        Me.mnuTraitsHighlightBlue.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightBlue.Text = "Blue"
        '
        'ToolStripSeparator50
        '
        Me.ToolStripSeparator50.Name = "ToolStripSeparator50"
        Me.ToolStripSeparator50.Size = New System.Drawing.Size(118, 6)
        '
        'mnuTraitsHighlightOn
        '
        Me.mnuTraitsHighlightOn.Enabled = False
        Me.mnuTraitsHighlightOn.Image = CType(resources.GetObject("mnuTraitsHighlightOn.Image"), System.Drawing.Image)
        Me.mnuTraitsHighlightOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsHighlightOn.Name = "mnuTraitsHighlightOn"
        Me.mnuTraitsHighlightOn.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightOn.Text = "On"
        Me.mnuTraitsHighlightOn.Visible = False
        '
        'mnuTraitsHighlightOff
        '
        Me.mnuTraitsHighlightOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsHighlightOff.Name = "mnuTraitsHighlightOff"
        Me.mnuTraitsHighlightOff.Size = New System.Drawing.Size(121, 22)
        Me.mnuTraitsHighlightOff.Text = "None"
        '
        'mnuTraitsGMSheet
        '
        Me.mnuTraitsGMSheet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsGMSheetOn, Me.mnuTraitsGMSheetOff})
        Me.mnuTraitsGMSheet.Image = CType(resources.GetObject("mnuTraitsGMSheet.Image"), System.Drawing.Image)
        Me.mnuTraitsGMSheet.Name = "mnuTraitsGMSheet"
        Me.mnuTraitsGMSheet.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsGMSheet.Text = "GM Sheet"
        '
        'mnuTraitsGMSheetOn
        '
        Me.mnuTraitsGMSheetOn.Image = CType(resources.GetObject("mnuTraitsGMSheetOn.Image"), System.Drawing.Image)
        Me.mnuTraitsGMSheetOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsGMSheetOn.Name = "mnuTraitsGMSheetOn"
        Me.mnuTraitsGMSheetOn.Size = New System.Drawing.Size(115, 22)
        Me.mnuTraitsGMSheetOn.Text = "Include"
        '
        'mnuTraitsGMSheetOff
        '
        Me.mnuTraitsGMSheetOff.Image = CType(resources.GetObject("mnuTraitsGMSheetOff.Image"), System.Drawing.Image)
        Me.mnuTraitsGMSheetOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsGMSheetOff.Name = "mnuTraitsGMSheetOff"
        Me.mnuTraitsGMSheetOff.Size = New System.Drawing.Size(115, 22)
        Me.mnuTraitsGMSheetOff.Text = "Exclude"
        '
        'mnuTraitsBonuses
        '
        Me.mnuTraitsBonuses.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsBonusesOn, Me.mnuTraitsBonusesOff})
        Me.mnuTraitsBonuses.Name = "mnuTraitsBonuses"
        Me.mnuTraitsBonuses.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsBonuses.Text = "Active/Inactive"
        '
        'mnuTraitsBonusesOn
        '
        Me.mnuTraitsBonusesOn.Image = CType(resources.GetObject("mnuTraitsBonusesOn.Image"), System.Drawing.Image)
        Me.mnuTraitsBonusesOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsBonusesOn.Name = "mnuTraitsBonusesOn"
        Me.mnuTraitsBonusesOn.Size = New System.Drawing.Size(115, 22)
        Me.mnuTraitsBonusesOn.Text = "Active"
        '
        'mnuTraitsBonusesOff
        '
        Me.mnuTraitsBonusesOff.Image = CType(resources.GetObject("mnuTraitsBonusesOff.Image"), System.Drawing.Image)
        Me.mnuTraitsBonusesOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsBonusesOff.Name = "mnuTraitsBonusesOff"
        Me.mnuTraitsBonusesOff.Size = New System.Drawing.Size(115, 22)
        Me.mnuTraitsBonusesOff.Text = "Inactive"
        '
        'mnuTraitsParent
        '
        Me.mnuTraitsParent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsParentAddTo, Me.mnuTraitsParentRemoveFrom, Me.ToolStripSeparator39, Me.mnuTraitsParentAddFlag, Me.mnuTraitsParentRemoveFlag})
        Me.mnuTraitsParent.Image = CType(resources.GetObject("mnuTraitsParent.Image"), System.Drawing.Image)
        Me.mnuTraitsParent.Name = "mnuTraitsParent"
        Me.mnuTraitsParent.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsParent.Text = "Parent/Child"
        '
        'mnuTraitsParentAddTo
        '
        Me.mnuTraitsParentAddTo.Image = CType(resources.GetObject("mnuTraitsParentAddTo.Image"), System.Drawing.Image)
        Me.mnuTraitsParentAddTo.Name = "mnuTraitsParentAddTo"
        Me.mnuTraitsParentAddTo.Size = New System.Drawing.Size(183, 22)
        Me.mnuTraitsParentAddTo.Text = "Add to Parent"
        '
        'mnuTraitsParentRemoveFrom
        '
        Me.mnuTraitsParentRemoveFrom.Image = CType(resources.GetObject("mnuTraitsParentRemoveFrom.Image"), System.Drawing.Image)
        Me.mnuTraitsParentRemoveFrom.Name = "mnuTraitsParentRemoveFrom"
        Me.mnuTraitsParentRemoveFrom.Size = New System.Drawing.Size(183, 22)
        Me.mnuTraitsParentRemoveFrom.Text = "Remove from Parent"
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(180, 6)
        '
        'mnuTraitsParentAddFlag
        '
        Me.mnuTraitsParentAddFlag.Name = "mnuTraitsParentAddFlag"
        Me.mnuTraitsParentAddFlag.Size = New System.Drawing.Size(183, 22)
        Me.mnuTraitsParentAddFlag.Text = "Mark as Parent"
        '
        'mnuTraitsParentRemoveFlag
        '
        Me.mnuTraitsParentRemoveFlag.Name = "mnuTraitsParentRemoveFlag"
        Me.mnuTraitsParentRemoveFlag.Size = New System.Drawing.Size(183, 22)
        Me.mnuTraitsParentRemoveFlag.Text = "Unmark as Parent"
        '
        'mnuTraitsComponent
        '
        Me.mnuTraitsComponent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsComponentEnable, Me.mnuTraitsComponentDisable})
        Me.mnuTraitsComponent.Name = "mnuTraitsComponent"
        Me.mnuTraitsComponent.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsComponent.Text = "Component"
        '
        'mnuTraitsComponentEnable
        '
        Me.mnuTraitsComponentEnable.Image = CType(resources.GetObject("mnuTraitsComponentEnable.Image"), System.Drawing.Image)
        Me.mnuTraitsComponentEnable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsComponentEnable.Name = "mnuTraitsComponentEnable"
        Me.mnuTraitsComponentEnable.Size = New System.Drawing.Size(112, 22)
        Me.mnuTraitsComponentEnable.Text = "Enable"
        '
        'mnuTraitsComponentDisable
        '
        Me.mnuTraitsComponentDisable.Image = CType(resources.GetObject("mnuTraitsComponentDisable.Image"), System.Drawing.Image)
        Me.mnuTraitsComponentDisable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTraitsComponentDisable.Name = "mnuTraitsComponentDisable"
        Me.mnuTraitsComponentDisable.Size = New System.Drawing.Size(112, 22)
        Me.mnuTraitsComponentDisable.Text = "Disable"
        '
        'mnuTraitsLoadout
        '
        Me.mnuTraitsLoadout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsLoadoutAdd, Me.mnuTraitsLoadoutRemove, Me.ToolStripSeparator53, Me.ToolStripMenuItem4})
        Me.mnuTraitsLoadout.Image = My.Resources.Resources.alpha_24_box_open
        Me.mnuTraitsLoadout.Name = "mnuTraitsLoadout"
        Me.mnuTraitsLoadout.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsLoadout.Text = "Loadout"
        '
        'mnuTraitsLoadoutAdd
        '
        Me.mnuTraitsLoadoutAdd.Image = My.Resources.Resources.alpha_24_plus
        Me.mnuTraitsLoadoutAdd.Name = "mnuTraitsLoadoutAdd"
        Me.mnuTraitsLoadoutAdd.Size = New System.Drawing.Size(189, 22)
        Me.mnuTraitsLoadoutAdd.Text = "Add to Current"
        '
        'mnuTraitsLoadoutRemove
        '
        Me.mnuTraitsLoadoutRemove.Image = My.Resources.Resources.alpha_24_minus
        Me.mnuTraitsLoadoutRemove.Name = "mnuTraitsLoadoutRemove"
        Me.mnuTraitsLoadoutRemove.Size = New System.Drawing.Size(189, 22)
        Me.mnuTraitsLoadoutRemove.Text = "Remove from Current"
        '
        'ToolStripSeparator53
        '
        Me.ToolStripSeparator53.Name = "ToolStripSeparator53"
        Me.ToolStripSeparator53.Size = New System.Drawing.Size(186, 6)
        Me.ToolStripSeparator53.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(189, 22)
        Me.ToolStripMenuItem4.Text = "Add To"
        Me.ToolStripMenuItem4.Visible = False
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTraitsNeeds
        '
        Me.mnuTraitsNeeds.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTraitsNeedsCheckAll, Me.mnuTraitsNeedsCheckSelected})
        Me.mnuTraitsNeeds.Name = "mnuTraitsNeeds"
        Me.mnuTraitsNeeds.Size = New System.Drawing.Size(200, 22)
        Me.mnuTraitsNeeds.Text = "Needs"
        '
        'mnuTraitsNeedsCheckAll
        '
        Me.mnuTraitsNeedsCheckAll.Name = "mnuTraitsNeedsCheckAll"
        Me.mnuTraitsNeedsCheckAll.Size = New System.Drawing.Size(154, 22)
        Me.mnuTraitsNeedsCheckAll.Text = "Check All"
        '
        'mnuTraitsNeedsCheckSelected
        '
        Me.mnuTraitsNeedsCheckSelected.Name = "mnuTraitsNeedsCheckSelected"
        Me.mnuTraitsNeedsCheckSelected.Size = New System.Drawing.Size(154, 22)
        Me.mnuTraitsNeedsCheckSelected.Text = "Check Selected"
        '
        'menuCharacter
        '
        Me.menuCharacter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuToolsRecalcAll, Me.menuCharacterResync, Me.menuCharacterLibrary, Me.ToolStripSeparator41, Me.menuCharacterNeedsCheck, Me.ToolStripSeparator35, Me.menuViewGroups, Me.menuCharacterTags, Me.menuViewMessages, Me.ToolStripSeparator24, Me.menuViewAppearance, Me.menuViewCampaignLog, Me.menuViewCampaignSettings, Me.menuViewDescription, Me.menuViewLoadouts, Me.menuViewNotes, Me.menuViewPortrait, Me.menuViewProtection, Me.menuViewTransform})
        Me.menuCharacter.Name = "menuCharacter"
        Me.menuCharacter.Size = New System.Drawing.Size(70, 20)
        Me.menuCharacter.Text = "&Character"
        '
        'menuToolsRecalcAll
        '
        Me.menuToolsRecalcAll.Image = CType(resources.GetObject("menuToolsRecalcAll.Image"), System.Drawing.Image)
        Me.menuToolsRecalcAll.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuToolsRecalcAll.Name = "menuToolsRecalcAll"
        Me.menuToolsRecalcAll.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menuToolsRecalcAll.Size = New System.Drawing.Size(174, 22)
        Me.menuToolsRecalcAll.Text = "&Recalculate All"
        '
        'menuCharacterResync
        '
        Me.menuCharacterResync.Image = CType(resources.GetObject("menuCharacterResync.Image"), System.Drawing.Image)
        Me.menuCharacterResync.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuCharacterResync.Name = "menuCharacterResync"
        Me.menuCharacterResync.Size = New System.Drawing.Size(174, 22)
        Me.menuCharacterResync.Text = "Resynchronize..."
        '
        'menuCharacterLibrary
        '
        Me.menuCharacterLibrary.Image = My.Resources.Resources.alpha_24_user_books
        Me.menuCharacterLibrary.Name = "menuCharacterLibrary"
        Me.menuCharacterLibrary.Size = New System.Drawing.Size(174, 22)
        Me.menuCharacterLibrary.Text = "Switch Library"
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        Me.ToolStripSeparator41.Size = New System.Drawing.Size(171, 6)
        '
        'menuCharacterNeedsCheck
        '
        Me.menuCharacterNeedsCheck.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuCharacterNeedsCheckAllTraits})
        Me.menuCharacterNeedsCheck.Name = "menuCharacterNeedsCheck"
        Me.menuCharacterNeedsCheck.Size = New System.Drawing.Size(174, 22)
        Me.menuCharacterNeedsCheck.Text = "Needs Check"
        '
        'menuCharacterNeedsCheckAllTraits
        '
        Me.menuCharacterNeedsCheckAllTraits.Name = "menuCharacterNeedsCheckAllTraits"
        Me.menuCharacterNeedsCheckAllTraits.Size = New System.Drawing.Size(118, 22)
        Me.menuCharacterNeedsCheckAllTraits.Text = "All Traits"
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(171, 6)
        '
        'menuViewGroups
        '
        Me.menuViewGroups.Name = "menuViewGroups"
        Me.menuViewGroups.Size = New System.Drawing.Size(174, 22)
        Me.menuViewGroups.Text = "Groups"
        '
        'menuCharacterTags
        '
        Me.menuCharacterTags.Name = "menuCharacterTags"
        Me.menuCharacterTags.Size = New System.Drawing.Size(174, 22)
        Me.menuCharacterTags.Text = "Tags"
        '
        'menuViewMessages
        '
        Me.menuViewMessages.Image = CType(resources.GetObject("menuViewMessages.Image"), System.Drawing.Image)
        Me.menuViewMessages.Name = "menuViewMessages"
        Me.menuViewMessages.Size = New System.Drawing.Size(174, 22)
        Me.menuViewMessages.Text = "Messages"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(171, 6)
        '
        'menuViewAppearance
        '
        Me.menuViewAppearance.Image = CType(resources.GetObject("menuViewAppearance.Image"), System.Drawing.Image)
        Me.menuViewAppearance.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewAppearance.Name = "menuViewAppearance"
        Me.menuViewAppearance.Size = New System.Drawing.Size(174, 22)
        Me.menuViewAppearance.Text = "Appearance"
        '
        'menuViewCampaignLog
        '
        Me.menuViewCampaignLog.Image = CType(resources.GetObject("menuViewCampaignLog.Image"), System.Drawing.Image)
        Me.menuViewCampaignLog.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewCampaignLog.Name = "menuViewCampaignLog"
        Me.menuViewCampaignLog.Size = New System.Drawing.Size(174, 22)
        Me.menuViewCampaignLog.Text = "Campaign Log"
        '
        'menuViewCampaignSettings
        '
        Me.menuViewCampaignSettings.Image = CType(resources.GetObject("menuViewCampaignSettings.Image"), System.Drawing.Image)
        Me.menuViewCampaignSettings.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewCampaignSettings.Name = "menuViewCampaignSettings"
        Me.menuViewCampaignSettings.Size = New System.Drawing.Size(174, 22)
        Me.menuViewCampaignSettings.Text = "Campaign Settings"
        '
        'menuViewDescription
        '
        Me.menuViewDescription.Image = CType(resources.GetObject("menuViewDescription.Image"), System.Drawing.Image)
        Me.menuViewDescription.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewDescription.Name = "menuViewDescription"
        Me.menuViewDescription.Size = New System.Drawing.Size(174, 22)
        Me.menuViewDescription.Text = "Description"
        '
        'menuViewLoadouts
        '
        Me.menuViewLoadouts.Image = CType(resources.GetObject("menuViewLoadouts.Image"), System.Drawing.Image)
        Me.menuViewLoadouts.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewLoadouts.Name = "menuViewLoadouts"
        Me.menuViewLoadouts.Size = New System.Drawing.Size(174, 22)
        Me.menuViewLoadouts.Text = "Loadouts"
        '
        'menuViewNotes
        '
        Me.menuViewNotes.Image = CType(resources.GetObject("menuViewNotes.Image"), System.Drawing.Image)
        Me.menuViewNotes.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewNotes.Name = "menuViewNotes"
        Me.menuViewNotes.Size = New System.Drawing.Size(174, 22)
        Me.menuViewNotes.Text = "Notes"
        '
        'menuViewPortrait
        '
        Me.menuViewPortrait.Image = CType(resources.GetObject("menuViewPortrait.Image"), System.Drawing.Image)
        Me.menuViewPortrait.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewPortrait.Name = "menuViewPortrait"
        Me.menuViewPortrait.Size = New System.Drawing.Size(174, 22)
        Me.menuViewPortrait.Text = "Portrait"
        '
        'menuViewProtection
        '
        Me.menuViewProtection.Image = CType(resources.GetObject("menuViewProtection.Image"), System.Drawing.Image)
        Me.menuViewProtection.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewProtection.Name = "menuViewProtection"
        Me.menuViewProtection.Size = New System.Drawing.Size(174, 22)
        Me.menuViewProtection.Text = "Protection"
        '
        'menuViewTransform
        '
        Me.menuViewTransform.Image = My.Resources.Resources.alpha_24_multiplicity
        Me.menuViewTransform.Name = "menuViewTransform"
        Me.menuViewTransform.Size = New System.Drawing.Size(174, 22)
        Me.menuViewTransform.Text = "Transforms"
        '
        'menuParty
        '
        Me.menuParty.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPartySave, Me.mnuPartyLog})
        Me.menuParty.Name = "menuParty"
        Me.menuParty.Size = New System.Drawing.Size(46, 20)
        Me.menuParty.Text = "&Party"
        '
        'mnuPartySave
        '
        Me.mnuPartySave.Image = CType(resources.GetObject("mnuPartySave.Image"), System.Drawing.Image)
        Me.mnuPartySave.Name = "mnuPartySave"
        Me.mnuPartySave.Size = New System.Drawing.Size(163, 22)
        Me.mnuPartySave.Text = "Save Party List..."
        '
        'mnuPartyLog
        '
        Me.mnuPartyLog.Name = "mnuPartyLog"
        Me.mnuPartyLog.Size = New System.Drawing.Size(163, 22)
        Me.mnuPartyLog.Text = "Party Log Entry..."
        '
        'menuView
        '
        Me.menuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuToolsToolbars, Me.menuToolsTraitInfoPane, Me.menuToolsLoggingPane, Me.LoggingPaneLocationToolStripMenuItem, Me.menuToolsFloater, Me.ToolStripSeparator23, Me.menuViewZoom, Me.menuViewZoomTabletMode})
        Me.menuView.Name = "menuView"
        Me.menuView.Size = New System.Drawing.Size(44, 20)
        Me.menuView.Text = "&View"
        '
        'menuToolsToolbars
        '
        Me.menuToolsToolbars.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuToolsToolbarFile, Me.menuToolsToolbarCharacter, Me.menuToolsToolbarDisplay, Me.ToolStripSeparator47, Me.menuToolsToolbarLock})
        Me.menuToolsToolbars.Name = "menuToolsToolbars"
        Me.menuToolsToolbars.Size = New System.Drawing.Size(196, 22)
        Me.menuToolsToolbars.Text = "Toolbars"
        '
        'menuToolsToolbarFile
        '
        Me.menuToolsToolbarFile.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuToolsToolbarFile.Name = "menuToolsToolbarFile"
        Me.menuToolsToolbarFile.Size = New System.Drawing.Size(146, 22)
        Me.menuToolsToolbarFile.Text = "File"
        '
        'menuToolsToolbarCharacter
        '
        Me.menuToolsToolbarCharacter.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuToolsToolbarCharacter.Name = "menuToolsToolbarCharacter"
        Me.menuToolsToolbarCharacter.Size = New System.Drawing.Size(146, 22)
        Me.menuToolsToolbarCharacter.Text = "Character"
        '
        'menuToolsToolbarDisplay
        '
        Me.menuToolsToolbarDisplay.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuToolsToolbarDisplay.Name = "menuToolsToolbarDisplay"
        Me.menuToolsToolbarDisplay.Size = New System.Drawing.Size(146, 22)
        Me.menuToolsToolbarDisplay.Text = "Display"
        '
        'ToolStripSeparator47
        '
        Me.ToolStripSeparator47.Name = "ToolStripSeparator47"
        Me.ToolStripSeparator47.Size = New System.Drawing.Size(143, 6)
        '
        'menuToolsToolbarLock
        '
        Me.menuToolsToolbarLock.Name = "menuToolsToolbarLock"
        Me.menuToolsToolbarLock.Size = New System.Drawing.Size(146, 22)
        Me.menuToolsToolbarLock.Text = "Lock Toolbars"
        '
        'menuToolsTraitInfoPane
        '
        Me.menuToolsTraitInfoPane.Image = CType(resources.GetObject("menuToolsTraitInfoPane.Image"), System.Drawing.Image)
        Me.menuToolsTraitInfoPane.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuToolsTraitInfoPane.Name = "menuToolsTraitInfoPane"
        Me.menuToolsTraitInfoPane.Size = New System.Drawing.Size(196, 22)
        Me.menuToolsTraitInfoPane.Text = "Info Pane"
        '
        'menuToolsLoggingPane
        '
        Me.menuToolsLoggingPane.Image = CType(resources.GetObject("menuToolsLoggingPane.Image"), System.Drawing.Image)
        Me.menuToolsLoggingPane.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuToolsLoggingPane.Name = "menuToolsLoggingPane"
        Me.menuToolsLoggingPane.Size = New System.Drawing.Size(196, 22)
        Me.menuToolsLoggingPane.Text = "Logging Pane"
        '
        'LoggingPaneLocationToolStripMenuItem
        '
        Me.LoggingPaneLocationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuViewLoggingBottom, Me.menuViewLoggingRight})
        Me.LoggingPaneLocationToolStripMenuItem.Name = "LoggingPaneLocationToolStripMenuItem"
        Me.LoggingPaneLocationToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.LoggingPaneLocationToolStripMenuItem.Text = "Logging Pane Location"
        '
        'menuViewLoggingBottom
        '
        Me.menuViewLoggingBottom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuViewLoggingBottom.Name = "menuViewLoggingBottom"
        Me.menuViewLoggingBottom.Size = New System.Drawing.Size(161, 22)
        Me.menuViewLoggingBottom.Text = "Window Bottom"
        '
        'menuViewLoggingRight
        '
        Me.menuViewLoggingRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuViewLoggingRight.Name = "menuViewLoggingRight"
        Me.menuViewLoggingRight.Size = New System.Drawing.Size(161, 22)
        Me.menuViewLoggingRight.Text = "Window Right"
        '
        'menuToolsFloater
        '
        Me.menuToolsFloater.Name = "menuToolsFloater"
        Me.menuToolsFloater.Size = New System.Drawing.Size(196, 22)
        Me.menuToolsFloater.Text = "&Floater"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(193, 6)
        '
        'menuViewZoom
        '
        Me.menuViewZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuViewZoomNormal, Me.menuViewZoomMedium, Me.menuViewZoomLarge, Me.ToolStripSeparator32, Me.menuViewZoomTouch})
        Me.menuViewZoom.Image = CType(resources.GetObject("menuViewZoom.Image"), System.Drawing.Image)
        Me.menuViewZoom.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewZoom.Name = "menuViewZoom"
        Me.menuViewZoom.Size = New System.Drawing.Size(196, 22)
        Me.menuViewZoom.Text = "Zoom"
        '
        'menuViewZoomNormal
        '
        Me.menuViewZoomNormal.Image = CType(resources.GetObject("menuViewZoomNormal.Image"), System.Drawing.Image)
        Me.menuViewZoomNormal.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewZoomNormal.Name = "menuViewZoomNormal"
        Me.menuViewZoomNormal.Size = New System.Drawing.Size(141, 22)
        Me.menuViewZoomNormal.Text = "Normal"
        '
        'menuViewZoomMedium
        '
        Me.menuViewZoomMedium.Image = CType(resources.GetObject("menuViewZoomMedium.Image"), System.Drawing.Image)
        Me.menuViewZoomMedium.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewZoomMedium.Name = "menuViewZoomMedium"
        Me.menuViewZoomMedium.Size = New System.Drawing.Size(141, 22)
        Me.menuViewZoomMedium.Text = "Medium"
        '
        'menuViewZoomLarge
        '
        Me.menuViewZoomLarge.Image = CType(resources.GetObject("menuViewZoomLarge.Image"), System.Drawing.Image)
        Me.menuViewZoomLarge.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.menuViewZoomLarge.Name = "menuViewZoomLarge"
        Me.menuViewZoomLarge.Size = New System.Drawing.Size(141, 22)
        Me.menuViewZoomLarge.Text = "Large"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(138, 6)
        '
        'menuViewZoomTouch
        '
        Me.menuViewZoomTouch.Image = CType(resources.GetObject("menuViewZoomTouch.Image"), System.Drawing.Image)
        Me.menuViewZoomTouch.Name = "menuViewZoomTouch"
        Me.menuViewZoomTouch.Size = New System.Drawing.Size(141, 22)
        Me.menuViewZoomTouch.Text = "Jumbo Icons"
        '
        'menuViewZoomTabletMode
        '
        Me.menuViewZoomTabletMode.Name = "menuViewZoomTabletMode"
        Me.menuViewZoomTabletMode.Size = New System.Drawing.Size(196, 22)
        Me.menuViewZoomTabletMode.Text = "Use Tablet Mode"
        '
        'menuTools
        '
        Me.menuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuToolsPlugins, Me.CustomizeToolStripMenuItem, Me.ToolStripSeparator10, Me.menuToolsBuildBook, Me.ToolStripSeparator14, Me.menuToolsRandomCharacter, Me.menuToolsNewRandomCharacter, Me.ToolStripSeparator42, Me.menuToolsSearch, Me.menuToolsUndelete, Me.ToolStripSeparator4, Me.menuToolsSheetOptions, Me.menuToolsOptions})
        Me.menuTools.Name = "menuTools"
        Me.menuTools.Size = New System.Drawing.Size(46, 20)
        Me.menuTools.Text = "&Tools"
        '
        'menuToolsPlugins
        '
        Me.menuToolsPlugins.Image = My.Resources.Resources.alpha_24_plugin
        Me.menuToolsPlugins.Name = "menuToolsPlugins"
        Me.menuToolsPlugins.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsPlugins.Text = "Plugins..."
        '
        'CustomizeToolStripMenuItem
        '
        Me.CustomizeToolStripMenuItem.Enabled = False
        Me.CustomizeToolStripMenuItem.Name = "CustomizeToolStripMenuItem"
        Me.CustomizeToolStripMenuItem.Size = New System.Drawing.Size(361, 22)
        Me.CustomizeToolStripMenuItem.Text = "&Customize..."
        Me.CustomizeToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(358, 6)
        '
        'menuToolsBuildBook
        '
        Me.menuToolsBuildBook.Image = CType(resources.GetObject("menuToolsBuildBook.Image"), System.Drawing.Image)
        Me.menuToolsBuildBook.Name = "menuToolsBuildBook"
        Me.menuToolsBuildBook.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsBuildBook.Text = "Build Campaign Book..."
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(358, 6)
        '
        'menuToolsRandomCharacter
        '
        Me.menuToolsRandomCharacter.Name = "menuToolsRandomCharacter"
        Me.menuToolsRandomCharacter.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsRandomCharacter.Text = "Apply a Randomized Template..."
        '
        'menuToolsNewRandomCharacter
        '
        Me.menuToolsNewRandomCharacter.Name = "menuToolsNewRandomCharacter"
        Me.menuToolsNewRandomCharacter.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsNewRandomCharacter.Text = "Create New Characters from a Randomized Template..."
        '
        'ToolStripSeparator42
        '
        Me.ToolStripSeparator42.Name = "ToolStripSeparator42"
        Me.ToolStripSeparator42.Size = New System.Drawing.Size(358, 6)
        '
        'menuToolsSearch
        '
        Me.menuToolsSearch.Image = CType(resources.GetObject("menuToolsSearch.Image"), System.Drawing.Image)
        Me.menuToolsSearch.Name = "menuToolsSearch"
        Me.menuToolsSearch.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsSearch.Text = "Find Traits..."
        '
        'menuToolsUndelete
        '
        Me.menuToolsUndelete.Image = CType(resources.GetObject("menuToolsUndelete.Image"), System.Drawing.Image)
        Me.menuToolsUndelete.Name = "menuToolsUndelete"
        Me.menuToolsUndelete.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsUndelete.Text = "Recycle Bin..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(358, 6)
        '
        'menuToolsSheetOptions
        '
        Me.menuToolsSheetOptions.Image = CType(resources.GetObject("menuToolsSheetOptions.Image"), System.Drawing.Image)
        Me.menuToolsSheetOptions.Name = "menuToolsSheetOptions"
        Me.menuToolsSheetOptions.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsSheetOptions.Text = "Character Sheet Options..."
        '
        'menuToolsOptions
        '
        Me.menuToolsOptions.Image = CType(resources.GetObject("menuToolsOptions.Image"), System.Drawing.Image)
        Me.menuToolsOptions.Name = "menuToolsOptions"
        Me.menuToolsOptions.Size = New System.Drawing.Size(361, 22)
        Me.menuToolsOptions.Text = "&Options..."
        '
        'menuHelp
        '
        Me.menuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuHelpGuide, Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SearchToolStripMenuItem, Me.toolStripSeparator7, Me.menuHelpUpdate, Me.menuHelpForceUpdate, Me.ToolStripSeparator45, Me.menuHelpCredits, Me.menuHelpAbout})
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.Size = New System.Drawing.Size(44, 20)
        Me.menuHelp.Text = "&Help"
        '
        'menuHelpGuide
        '
        Me.menuHelpGuide.Name = "menuHelpGuide"
        Me.menuHelpGuide.Size = New System.Drawing.Size(171, 22)
        Me.menuHelpGuide.Text = "User Guide (PDF)"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Enabled = False
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        Me.ContentsToolStripMenuItem.Visible = False
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Enabled = False
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.IndexToolStripMenuItem.Text = "&Index"
        Me.IndexToolStripMenuItem.Visible = False
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Enabled = False
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.SearchToolStripMenuItem.Text = "&Search"
        Me.SearchToolStripMenuItem.Visible = False
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(168, 6)
        '
        'menuHelpUpdate
        '
        Me.menuHelpUpdate.Name = "menuHelpUpdate"
        Me.menuHelpUpdate.Size = New System.Drawing.Size(171, 22)
        Me.menuHelpUpdate.Text = "Check for &Updates"
        '
        'menuHelpForceUpdate
        '
        Me.menuHelpForceUpdate.Enabled = False
        Me.menuHelpForceUpdate.Name = "menuHelpForceUpdate"
        Me.menuHelpForceUpdate.Size = New System.Drawing.Size(171, 22)
        Me.menuHelpForceUpdate.Text = "Force Update"
        Me.menuHelpForceUpdate.Visible = False
        '
        'ToolStripSeparator45
        '
        Me.ToolStripSeparator45.Name = "ToolStripSeparator45"
        Me.ToolStripSeparator45.Size = New System.Drawing.Size(168, 6)
        '
        'menuHelpCredits
        '
        Me.menuHelpCredits.Name = "menuHelpCredits"
        Me.menuHelpCredits.Size = New System.Drawing.Size(171, 22)
        Me.menuHelpCredits.Text = "Credits..."
        '
        'menuHelpAbout
        '
        Me.menuHelpAbout.Name = "menuHelpAbout"
        Me.menuHelpAbout.Size = New System.Drawing.Size(171, 22)
        Me.menuHelpAbout.Text = "&About..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1001, 640)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.Text = "GURPS Character Assistant"
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.splitUIandLog.Panel1.ResumeLayout(False)
        Me.splitUIandLog.Panel2.ResumeLayout(False)
        CType(Me.splitUIandLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitUIandLog.ResumeLayout(False)
        Me.splitUIandViewInfo.Panel1.ResumeLayout(False)
        Me.splitUIandViewInfo.Panel2.ResumeLayout(False)
        CType(Me.splitUIandViewInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitUIandViewInfo.ResumeLayout(False)
        CType(Me.tabUserView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUserView.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.splitSysTraitsAndCharView.Panel1.ResumeLayout(False)
        Me.splitSysTraitsAndCharView.Panel1.PerformLayout()
        Me.splitSysTraitsAndCharView.Panel2.ResumeLayout(False)
        Me.splitSysTraitsAndCharView.Panel2.PerformLayout()
        CType(Me.splitSysTraitsAndCharView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitSysTraitsAndCharView.ResumeLayout(False)
        Me.CharacterToolStrip.ResumeLayout(False)
        Me.CharacterToolStrip.PerformLayout()
        Me.C1DockingTabPage3.ResumeLayout(False)
        CType(Me.tabTraits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTraits.ResumeLayout(False)
        Me.popupTabTraits.ResumeLayout(False)
        Me.tabAttributes.ResumeLayout(False)
        Me.tabAdvantages.ResumeLayout(False)
        Me.C1DockingTabPage4.ResumeLayout(False)
        Me.splitSheetView.Panel1.ResumeLayout(False)
        Me.splitSheetView.Panel2.ResumeLayout(False)
        Me.splitSheetView.Panel2.PerformLayout()
        CType(Me.splitSheetView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitSheetView.ResumeLayout(False)
        Me.splitPreview.Panel1.ResumeLayout(False)
        Me.splitPreview.Panel2.ResumeLayout(False)
        CType(Me.splitPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitPreview.ResumeLayout(False)
        Me.PreviewToolStrip.ResumeLayout(False)
        Me.PreviewToolStrip.PerformLayout()
        Me.C1DockingTabPage5.ResumeLayout(False)
        Me.splitUsesAndInfo.Panel1.ResumeLayout(False)
        Me.splitUsesAndInfo.Panel2.ResumeLayout(False)
        CType(Me.splitUsesAndInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitUsesAndInfo.ResumeLayout(False)
        Me.splitViewInfoAndLog.Panel1.ResumeLayout(False)
        CType(Me.splitViewInfoAndLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitViewInfoAndLog.ResumeLayout(False)
        Me.panelViewInfo.ResumeLayout(False)
        Me.panelViewInfoHeader.ResumeLayout(False)
        CType(Me.tabCharacters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCharacters.ResumeLayout(False)
        Me.FileToolStrip.ResumeLayout(False)
        Me.FileToolStrip.PerformLayout()
        Me.SecondaryToolStrip.ResumeLayout(False)
        Me.SecondaryToolStrip.PerformLayout()
        Me.DisplayToolStrip.ResumeLayout(False)
        Me.DisplayToolStrip.PerformLayout()
        CType(Me.C1PrintDocument1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popupTraitBoxes.ResumeLayout(False)
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
