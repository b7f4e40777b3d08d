Partial Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.splitTraitsClassic = New System.Windows.Forms.SplitContainer
        Me.pnlLibrary = New System.Windows.Forms.Panel
        Me.pnlSysStuff = New System.Windows.Forms.Panel
        Me.lstSysList = New System.Windows.Forms.ListBox
        Me.menuLibraryRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuExcludeCats = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExcludeCatsFromAll = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlLibraryItems = New System.Windows.Forms.Panel
        Me.lblLibraryItems = New System.Windows.Forms.Label
        Me.lblLibImage = New System.Windows.Forms.Label
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.pnlCharStuff = New System.Windows.Forms.Panel
        Me.lstCharList = New System.Windows.Forms.ListBox
        Me.popupRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRightClickEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurightclickModifiers = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurightclickExpand = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnurightclickDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickCopyTraits = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickCopyMods = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickHighlight = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightYellow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightPink = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightMagenta = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightLime = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightCyan = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightRed = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightGreen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightBlue = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickHighlightOn = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickHighlightOff = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickGMSheet = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickGMSheetOn = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickGMSheetOff = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickBonuses = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickBonusesOn = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickBonusesOff = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickParent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickParentAddTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickParentRemoveFrom = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickParentAddFlag = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickParentRemoveFlag = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickComponent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickComponentEnable = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickComponentDisable = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickLoadout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickLoadoutAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickLoadoutRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator48 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickLoadoutAddTo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickNeeds = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickNeedsCheckAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickNeedsCheckSelected = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickConvertTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlCharacterItems = New System.Windows.Forms.Panel
        Me.lblCharacterItems = New System.Windows.Forms.Label
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Option1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Option2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Option3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Label4 = New System.Windows.Forms.Label
        Me.usrEditButtons = New GCA5.usrCharacterEditTools
        Me.btnCustomize = New System.Windows.Forms.Button
        Me.comboCats = New System.Windows.Forms.ComboBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.cmbFilter = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnClearFilter = New System.Windows.Forms.Button
        Me.pnlNoShowCats = New System.Windows.Forms.Panel
        Me.mylistCloud = New MiserCheckedListbox
        Me.lblSpacer = New System.Windows.Forms.Label
        Me.btnClearNoShowCats = New System.Windows.Forms.Button
        Me.pnlCategory = New System.Windows.Forms.Panel
        Me.btnGear = New System.Windows.Forms.Button
        Me.pnlWarning = New System.Windows.Forms.Panel
        Me.lblResync = New MiserWarningLabel
        Me.lblLib = New MiserWarningLabel
        Me.lblChar = New MiserWarningLabel
        CType(Me.splitTraitsClassic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitTraitsClassic.Panel1.SuspendLayout()
        Me.splitTraitsClassic.Panel2.SuspendLayout()
        Me.splitTraitsClassic.SuspendLayout()
        Me.pnlLibrary.SuspendLayout()
        Me.pnlSysStuff.SuspendLayout()
        Me.menuLibraryRightClick.SuspendLayout()
        Me.pnlLibraryItems.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlCharStuff.SuspendLayout()
        Me.popupRightClick.SuspendLayout()
        Me.pnlCharacterItems.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlNoShowCats.SuspendLayout()
        Me.pnlCategory.SuspendLayout()
        Me.pnlWarning.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitTraitsClassic
        '
        Me.splitTraitsClassic.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitTraitsClassic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitTraitsClassic.Location = New System.Drawing.Point(0, 155)
        Me.splitTraitsClassic.Name = "splitTraitsClassic"
        '
        'splitTraitsClassic.Panel1
        '
        Me.splitTraitsClassic.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.splitTraitsClassic.Panel1.Controls.Add(Me.pnlLibrary)
        Me.splitTraitsClassic.Panel1.Controls.Add(Me.pnlButtons)
        '
        'splitTraitsClassic.Panel2
        '
        Me.splitTraitsClassic.Panel2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.splitTraitsClassic.Panel2.Controls.Add(Me.pnlCharStuff)
        Me.splitTraitsClassic.Size = New System.Drawing.Size(679, 314)
        Me.splitTraitsClassic.SplitterDistance = 370
        Me.splitTraitsClassic.TabIndex = 13
        '
        'pnlLibrary
        '
        Me.pnlLibrary.Controls.Add(Me.pnlSysStuff)
        Me.pnlLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLibrary.Location = New System.Drawing.Point(0, 0)
        Me.pnlLibrary.Name = "pnlLibrary"
        Me.pnlLibrary.Size = New System.Drawing.Size(286, 314)
        Me.pnlLibrary.TabIndex = 13
        '
        'pnlSysStuff
        '
        Me.pnlSysStuff.BackColor = System.Drawing.Color.Black
        Me.pnlSysStuff.Controls.Add(Me.lstSysList)
        Me.pnlSysStuff.Controls.Add(Me.pnlLibraryItems)
        Me.pnlSysStuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSysStuff.ForeColor = System.Drawing.Color.White
        Me.pnlSysStuff.Location = New System.Drawing.Point(0, 0)
        Me.pnlSysStuff.Name = "pnlSysStuff"
        Me.pnlSysStuff.Size = New System.Drawing.Size(286, 314)
        Me.pnlSysStuff.TabIndex = 13
        '
        'lstSysList
        '
        Me.lstSysList.ContextMenuStrip = Me.menuLibraryRightClick
        Me.lstSysList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSysList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstSysList.FormattingEnabled = True
        Me.lstSysList.IntegralHeight = False
        Me.lstSysList.Location = New System.Drawing.Point(0, 34)
        Me.lstSysList.Name = "lstSysList"
        Me.lstSysList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSysList.Size = New System.Drawing.Size(286, 280)
        Me.lstSysList.TabIndex = 12
        '
        'menuLibraryRightClick
        '
        Me.menuLibraryRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExcludeCats, Me.mnuExcludeCatsFromAll})
        Me.menuLibraryRightClick.Name = "menuLibraryRightClick"
        Me.menuLibraryRightClick.Size = New System.Drawing.Size(192, 48)
        '
        'mnuExcludeCats
        '
        Me.mnuExcludeCats.Name = "mnuExcludeCats"
        Me.mnuExcludeCats.Size = New System.Drawing.Size(191, 22)
        Me.mnuExcludeCats.Text = "Exclude Trait Category"
        '
        'mnuExcludeCatsFromAll
        '
        Me.mnuExcludeCatsFromAll.Name = "mnuExcludeCatsFromAll"
        Me.mnuExcludeCatsFromAll.Size = New System.Drawing.Size(191, 22)
        Me.mnuExcludeCatsFromAll.Text = "Exclude Categories..."
        '
        'pnlLibraryItems
        '
        Me.pnlLibraryItems.Controls.Add(Me.lblLibraryItems)
        Me.pnlLibraryItems.Controls.Add(Me.lblLibImage)
        Me.pnlLibraryItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLibraryItems.Location = New System.Drawing.Point(0, 0)
        Me.pnlLibraryItems.Name = "pnlLibraryItems"
        Me.pnlLibraryItems.Size = New System.Drawing.Size(286, 34)
        Me.pnlLibraryItems.TabIndex = 11
        '
        'lblLibraryItems
        '
        Me.lblLibraryItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLibraryItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLibraryItems.ImageIndex = 0
        Me.lblLibraryItems.Location = New System.Drawing.Point(24, 0)
        Me.lblLibraryItems.Name = "lblLibraryItems"
        Me.lblLibraryItems.Size = New System.Drawing.Size(262, 34)
        Me.lblLibraryItems.TabIndex = 8
        Me.lblLibraryItems.Text = "Library Items"
        Me.lblLibraryItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLibImage
        '
        Me.lblLibImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLibImage.Image = My.Resources.Resources.alpha_24_books
        Me.lblLibImage.Location = New System.Drawing.Point(0, 0)
        Me.lblLibImage.Name = "lblLibImage"
        Me.lblLibImage.Size = New System.Drawing.Size(24, 34)
        Me.lblLibImage.TabIndex = 9
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.Controls.Add(Me.btnRemove)
        Me.pnlButtons.Controls.Add(Me.btnAdd)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtons.Location = New System.Drawing.Point(286, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(84, 314)
        Me.pnlButtons.TabIndex = 12
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(4, 62)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(77, 22)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "&Remove <<<"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(4, 34)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(77, 22)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "&Add >>>"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'pnlCharStuff
        '
        Me.pnlCharStuff.BackColor = System.Drawing.Color.Black
        Me.pnlCharStuff.Controls.Add(Me.lstCharList)
        Me.pnlCharStuff.Controls.Add(Me.pnlCharacterItems)
        Me.pnlCharStuff.Controls.Add(Me.usrEditButtons)
        Me.pnlCharStuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCharStuff.ForeColor = System.Drawing.Color.White
        Me.pnlCharStuff.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharStuff.Name = "pnlCharStuff"
        Me.pnlCharStuff.Size = New System.Drawing.Size(305, 314)
        Me.pnlCharStuff.TabIndex = 61
        '
        'lstCharList
        '
        Me.lstCharList.AllowDrop = True
        Me.lstCharList.ContextMenuStrip = Me.popupRightClick
        Me.lstCharList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCharList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstCharList.FormattingEnabled = True
        Me.lstCharList.IntegralHeight = False
        Me.lstCharList.Location = New System.Drawing.Point(0, 34)
        Me.lstCharList.Name = "lstCharList"
        Me.lstCharList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCharList.Size = New System.Drawing.Size(305, 254)
        Me.lstCharList.TabIndex = 60
        '
        'popupRightClick
        '
        Me.popupRightClick.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.popupRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickEdit, Me.mnurightclickModifiers, Me.mnurightclickExpand, Me.mnuRightClickConvertTemplate, Me.ToolStripSeparator18, Me.mnurightclickDelete, Me.ToolStripSeparator1, Me.mnuRightClickCopy, Me.mnuRightClickPaste, Me.ToolStripSeparator30, Me.mnuRightClickHighlight, Me.mnuRightClickGMSheet, Me.mnuRightClickBonuses, Me.mnuRightClickParent, Me.mnuRightClickComponent, Me.mnuRightClickLoadout, Me.ToolStripSeparator2, Me.mnuRightClickNeeds})
        Me.popupRightClick.Name = "ContextMenuStrip1"
        Me.popupRightClick.Size = New System.Drawing.Size(209, 470)
        '
        'mnuRightClickEdit
        '
        Me.mnuRightClickEdit.Image = My.Resources.Resources.toolbit_24_edit
        Me.mnuRightClickEdit.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickEdit.Name = "mnuRightClickEdit"
        Me.mnuRightClickEdit.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickEdit.Text = "Edit"
        '
        'mnurightclickModifiers
        '
        Me.mnurightclickModifiers.Image = My.Resources.Resources.toolbit_16_tools
        Me.mnurightclickModifiers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnurightclickModifiers.Name = "mnurightclickModifiers"
        Me.mnurightclickModifiers.Size = New System.Drawing.Size(208, 30)
        Me.mnurightclickModifiers.Text = "Modifiers"
        '
        'mnurightclickExpand
        '
        Me.mnurightclickExpand.Name = "mnurightclickExpand"
        Me.mnurightclickExpand.Size = New System.Drawing.Size(208, 30)
        Me.mnurightclickExpand.Text = "Collapse/Expand"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(205, 6)
        '
        'mnurightclickDelete
        '
        Me.mnurightclickDelete.Image = My.Resources.Resources.toolbit_24_delete
        Me.mnurightclickDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnurightclickDelete.Name = "mnurightclickDelete"
        Me.mnurightclickDelete.Size = New System.Drawing.Size(208, 30)
        Me.mnurightclickDelete.Text = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(205, 6)
        '
        'mnuRightClickCopy
        '
        Me.mnuRightClickCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickCopyTraits, Me.mnuRightClickCopyMods})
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
        Me.mnuRightClickHighlight.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickHighlightYellow, Me.mnuRightClickHighlightPink, Me.mnuRightClickHighlightMagenta, Me.mnuRightClickHighlightLime, Me.mnuRightClickHighlightCyan, Me.mnuRightClickHighlightRed, Me.mnuRightClickHighlightGreen, Me.mnuRightClickHighlightBlue, Me.ToolStripSeparator3, Me.mnuRightClickHighlightOn, Me.mnuRightClickHighlightOff})
        Me.mnuRightClickHighlight.Image = My.Resources.Resources.toolbit_24_highlight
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
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(118, 6)
        '
        'mnuRightClickHighlightOn
        '
        Me.mnuRightClickHighlightOn.Enabled = False
        Me.mnuRightClickHighlightOn.Image = My.Resources.Resources.toolbit_24_go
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
        Me.mnuRightClickGMSheet.Image = My.Resources.Resources.toolbit_24a_new
        Me.mnuRightClickGMSheet.Name = "mnuRightClickGMSheet"
        Me.mnuRightClickGMSheet.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickGMSheet.Text = "GM Sheet"
        '
        'mnuRightClickGMSheetOn
        '
        Me.mnuRightClickGMSheetOn.Image = My.Resources.Resources.toolbit_24_go
        Me.mnuRightClickGMSheetOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickGMSheetOn.Name = "mnuRightClickGMSheetOn"
        Me.mnuRightClickGMSheetOn.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickGMSheetOn.Text = "Include"
        '
        'mnuRightClickGMSheetOff
        '
        Me.mnuRightClickGMSheetOff.Image = My.Resources.Resources.toolbit_24_stop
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
        Me.mnuRightClickBonusesOn.Image = My.Resources.Resources.toolbit_24_go
        Me.mnuRightClickBonusesOn.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickBonusesOn.Name = "mnuRightClickBonusesOn"
        Me.mnuRightClickBonusesOn.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickBonusesOn.Text = "Active"
        '
        'mnuRightClickBonusesOff
        '
        Me.mnuRightClickBonusesOff.Image = My.Resources.Resources.toolbit_24_stop
        Me.mnuRightClickBonusesOff.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickBonusesOff.Name = "mnuRightClickBonusesOff"
        Me.mnuRightClickBonusesOff.Size = New System.Drawing.Size(115, 22)
        Me.mnuRightClickBonusesOff.Text = "Inactive"
        '
        'mnuRightClickParent
        '
        Me.mnuRightClickParent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickParentAddTo, Me.mnuRightClickParentRemoveFrom, Me.ToolStripSeparator31, Me.mnuRightClickParentAddFlag, Me.mnuRightClickParentRemoveFlag})
        Me.mnuRightClickParent.Image = My.Resources.Resources.toolbit_24a_group
        Me.mnuRightClickParent.Name = "mnuRightClickParent"
        Me.mnuRightClickParent.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickParent.Text = "Parent/Child"
        '
        'mnuRightClickParentAddTo
        '
        Me.mnuRightClickParentAddTo.Image = My.Resources.Resources.toolbit_24a_group
        Me.mnuRightClickParentAddTo.Name = "mnuRightClickParentAddTo"
        Me.mnuRightClickParentAddTo.Size = New System.Drawing.Size(183, 22)
        Me.mnuRightClickParentAddTo.Text = "Add to Parent"
        '
        'mnuRightClickParentRemoveFrom
        '
        Me.mnuRightClickParentRemoveFrom.Image = My.Resources.Resources.toolbit_24a_ungroup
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
        Me.mnuRightClickComponentEnable.Image = My.Resources.Resources.toolbit_24_go
        Me.mnuRightClickComponentEnable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickComponentEnable.Name = "mnuRightClickComponentEnable"
        Me.mnuRightClickComponentEnable.Size = New System.Drawing.Size(112, 22)
        Me.mnuRightClickComponentEnable.Text = "Enable"
        '
        'mnuRightClickComponentDisable
        '
        Me.mnuRightClickComponentDisable.Image = My.Resources.Resources.toolbit_24_stop
        Me.mnuRightClickComponentDisable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickComponentDisable.Name = "mnuRightClickComponentDisable"
        Me.mnuRightClickComponentDisable.Size = New System.Drawing.Size(112, 22)
        Me.mnuRightClickComponentDisable.Text = "Disable"
        '
        'mnuRightClickLoadout
        '
        Me.mnuRightClickLoadout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickLoadoutAdd, Me.mnuRightClickLoadoutRemove, Me.ToolStripSeparator48, Me.mnuRightClickLoadoutAddTo})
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(205, 6)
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
        'mnuRightClickConvertTemplate
        '
        Me.mnuRightClickConvertTemplate.Name = "mnuRightClickConvertTemplate"
        Me.mnuRightClickConvertTemplate.Size = New System.Drawing.Size(208, 30)
        Me.mnuRightClickConvertTemplate.Text = "Convert to Parent/Child"
        '
        'pnlCharacterItems
        '
        Me.pnlCharacterItems.Controls.Add(Me.lblCharacterItems)
        Me.pnlCharacterItems.Controls.Add(Me.Label4)
        Me.pnlCharacterItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCharacterItems.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharacterItems.Name = "pnlCharacterItems"
        Me.pnlCharacterItems.Size = New System.Drawing.Size(305, 34)
        Me.pnlCharacterItems.TabIndex = 12
        '
        'lblCharacterItems
        '
        Me.lblCharacterItems.ContextMenuStrip = Me.ContextMenuStrip2
        Me.lblCharacterItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCharacterItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCharacterItems.ImageIndex = 0
        Me.lblCharacterItems.Location = New System.Drawing.Point(24, 0)
        Me.lblCharacterItems.Name = "lblCharacterItems"
        Me.lblCharacterItems.Size = New System.Drawing.Size(281, 34)
        Me.lblCharacterItems.TabIndex = 8
        Me.lblCharacterItems.Text = "Character Items"
        Me.lblCharacterItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Option1ToolStripMenuItem, Me.Option2ToolStripMenuItem, Me.Option3ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(109, 70)
        '
        'Option1ToolStripMenuItem
        '
        Me.Option1ToolStripMenuItem.Image = My.Resources.Resources.alpha_16_indicate_sort_down_gray
        Me.Option1ToolStripMenuItem.Name = "Option1ToolStripMenuItem"
        Me.Option1ToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.Option1ToolStripMenuItem.Text = "Gray"
        '
        'Option2ToolStripMenuItem
        '
        Me.Option2ToolStripMenuItem.Image = My.Resources.Resources.alpha_16_indicate_sort_down_red
        Me.Option2ToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.Option2ToolStripMenuItem.Name = "Option2ToolStripMenuItem"
        Me.Option2ToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.Option2ToolStripMenuItem.Text = "Red"
        '
        'Option3ToolStripMenuItem
        '
        Me.Option3ToolStripMenuItem.Image = My.Resources.Resources.alpha_16_indicate_sort_down_yellow
        Me.Option3ToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.Option3ToolStripMenuItem.Name = "Option3ToolStripMenuItem"
        Me.Option3ToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.Option3ToolStripMenuItem.Text = "Yellow"
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Image = My.Resources.Resources.alpha_24_user_blue
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 34)
        Me.Label4.TabIndex = 9
        Me.Label4.Visible = False
        '
        'usrEditButtons
        '
        Me.usrEditButtons.AutoSize = True
        Me.usrEditButtons.ButtonDecrementEnabled = True
        Me.usrEditButtons.ButtonEditEnabled = False
        Me.usrEditButtons.ButtonIncrementEnabled = True
        Me.usrEditButtons.ButtonModifiersEnabled = False
        Me.usrEditButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.usrEditButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.usrEditButtons.Location = New System.Drawing.Point(0, 288)
        Me.usrEditButtons.Name = "usrEditButtons"
        Me.usrEditButtons.Size = New System.Drawing.Size(305, 26)
        Me.usrEditButtons.TabIndex = 61
        '
        'btnCustomize
        '
        Me.btnCustomize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCustomize.Enabled = False
        Me.btnCustomize.Location = New System.Drawing.Point(578, 4)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(75, 23)
        Me.btnCustomize.TabIndex = 1
        Me.btnCustomize.Text = "Customize..."
        Me.btnCustomize.UseVisualStyleBackColor = True
        Me.btnCustomize.Visible = False
        '
        'comboCats
        '
        Me.comboCats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboCats.FormattingEnabled = True
        Me.comboCats.Location = New System.Drawing.Point(3, 6)
        Me.comboCats.Name = "comboCats"
        Me.comboCats.Size = New System.Drawing.Size(641, 21)
        Me.comboCats.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.AutoSize = True
        Me.pnlTop.Controls.Add(Me.pnlFilter)
        Me.pnlTop.Controls.Add(Me.pnlNoShowCats)
        Me.pnlTop.Controls.Add(Me.pnlCategory)
        Me.pnlTop.Controls.Add(Me.pnlWarning)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.pnlTop.Size = New System.Drawing.Size(679, 155)
        Me.pnlTop.TabIndex = 0
        '
        'pnlFilter
        '
        Me.pnlFilter.Controls.Add(Me.cmbFilter)
        Me.pnlFilter.Controls.Add(Me.Label1)
        Me.pnlFilter.Controls.Add(Me.btnClearFilter)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilter.Location = New System.Drawing.Point(0, 125)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(679, 27)
        Me.pnlFilter.TabIndex = 21
        Me.pnlFilter.Visible = False
        '
        'cmbFilter
        '
        Me.cmbFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFilter.FormattingEnabled = True
        Me.cmbFilter.Location = New System.Drawing.Point(48, 3)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.Size = New System.Drawing.Size(596, 21)
        Me.cmbFilter.Sorted = True
        Me.cmbFilter.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Filter"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClearFilter
        '
        Me.btnClearFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearFilter.FlatAppearance.BorderSize = 0
        Me.btnClearFilter.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnClearFilter.Image = My.Resources.Resources.alpha_16_delete
        Me.btnClearFilter.Location = New System.Drawing.Point(650, 1)
        Me.btnClearFilter.Name = "btnClearFilter"
        Me.btnClearFilter.Size = New System.Drawing.Size(26, 23)
        Me.btnClearFilter.TabIndex = 2
        Me.btnClearFilter.UseVisualStyleBackColor = True
        '
        'pnlNoShowCats
        '
        Me.pnlNoShowCats.AutoSize = True
        Me.pnlNoShowCats.Controls.Add(Me.mylistCloud)
        Me.pnlNoShowCats.Controls.Add(Me.lblSpacer)
        Me.pnlNoShowCats.Controls.Add(Me.btnClearNoShowCats)
        Me.pnlNoShowCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNoShowCats.Location = New System.Drawing.Point(0, 96)
        Me.pnlNoShowCats.Name = "pnlNoShowCats"
        Me.pnlNoShowCats.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlNoShowCats.Size = New System.Drawing.Size(679, 29)
        Me.pnlNoShowCats.TabIndex = 23
        '
        'mylistCloud
        '
        Me.mylistCloud.AllowSingleClickChecking = True
        Me.mylistCloud.AltRowColor = System.Drawing.SystemColors.ControlLight
        Me.mylistCloud.Dock = System.Windows.Forms.DockStyle.Top
        Me.mylistCloud.FixHeightToContents = False
        Me.mylistCloud.ItemHeight = 16
        Me.mylistCloud.Items = Nothing
        Me.mylistCloud.Location = New System.Drawing.Point(3, 3)
        Me.mylistCloud.Name = "mylistCloud"
        Me.mylistCloud.Size = New System.Drawing.Size(642, 23)
        Me.mylistCloud.TabIndex = 3
        Me.mylistCloud.UseRoundBoxes = False
        '
        'lblSpacer
        '
        Me.lblSpacer.BackColor = System.Drawing.Color.Pink
        Me.lblSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblSpacer.Location = New System.Drawing.Point(645, 3)
        Me.lblSpacer.Name = "lblSpacer"
        Me.lblSpacer.Size = New System.Drawing.Size(5, 23)
        Me.lblSpacer.TabIndex = 5
        '
        'btnClearNoShowCats
        '
        Me.btnClearNoShowCats.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClearNoShowCats.FlatAppearance.BorderSize = 0
        Me.btnClearNoShowCats.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnClearNoShowCats.Image = My.Resources.Resources.alpha_16_delete
        Me.btnClearNoShowCats.Location = New System.Drawing.Point(650, 3)
        Me.btnClearNoShowCats.Name = "btnClearNoShowCats"
        Me.btnClearNoShowCats.Size = New System.Drawing.Size(26, 23)
        Me.btnClearNoShowCats.TabIndex = 4
        Me.btnClearNoShowCats.UseVisualStyleBackColor = True
        '
        'pnlCategory
        '
        Me.pnlCategory.Controls.Add(Me.comboCats)
        Me.pnlCategory.Controls.Add(Me.btnGear)
        Me.pnlCategory.Controls.Add(Me.btnCustomize)
        Me.pnlCategory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCategory.Location = New System.Drawing.Point(0, 66)
        Me.pnlCategory.Name = "pnlCategory"
        Me.pnlCategory.Size = New System.Drawing.Size(679, 30)
        Me.pnlCategory.TabIndex = 22
        '
        'btnGear
        '
        Me.btnGear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGear.FlatAppearance.BorderSize = 0
        Me.btnGear.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnGear.Image = My.Resources.Resources.alpha_16_filter
        Me.btnGear.Location = New System.Drawing.Point(650, 4)
        Me.btnGear.Name = "btnGear"
        Me.btnGear.Size = New System.Drawing.Size(26, 23)
        Me.btnGear.TabIndex = 2
        Me.btnGear.UseVisualStyleBackColor = True
        '
        'pnlWarning
        '
        Me.pnlWarning.BackColor = System.Drawing.SystemColors.Info
        Me.pnlWarning.Controls.Add(Me.lblResync)
        Me.pnlWarning.Controls.Add(Me.lblLib)
        Me.pnlWarning.Controls.Add(Me.lblChar)
        Me.pnlWarning.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWarning.ForeColor = System.Drawing.SystemColors.InfoText
        Me.pnlWarning.Location = New System.Drawing.Point(0, 0)
        Me.pnlWarning.Name = "pnlWarning"
        Me.pnlWarning.Size = New System.Drawing.Size(679, 66)
        Me.pnlWarning.TabIndex = 20
        Me.pnlWarning.Visible = False
        '
        'lblResync
        '
        Me.lblResync.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblResync.Image = My.Resources.Resources.alpha_16_information
        Me.lblResync.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblResync.Location = New System.Drawing.Point(384, 0)
        Me.lblResync.Name = "lblResync"
        Me.lblResync.ScaleImage = False
        Me.lblResync.Size = New System.Drawing.Size(192, 39)
        Me.lblResync.TabIndex = 2
        Me.lblResync.Text = "You should consider Resynchronizing this character if you continue to use this li" & _
            "brary."
        '
        'lblLib
        '
        Me.lblLib.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLib.Image = My.Resources.Resources.alpha_16_books
        Me.lblLib.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblLib.Location = New System.Drawing.Point(192, 0)
        Me.lblLib.Name = "lblLib"
        Me.lblLib.ScaleImage = False
        Me.lblLib.Size = New System.Drawing.Size(192, 26)
        Me.lblLib.TabIndex = 1
        Me.lblLib.Text = "These categories are found only in the library."
        '
        'lblChar
        '
        Me.lblChar.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblChar.Image = My.Resources.Resources.alpha_16_user_red
        Me.lblChar.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblChar.Location = New System.Drawing.Point(0, 0)
        Me.lblChar.Name = "lblChar"
        Me.lblChar.ScaleImage = False
        Me.lblChar.Size = New System.Drawing.Size(192, 26)
        Me.lblChar.TabIndex = 0
        Me.lblChar.Text = "These categories are found only in the character."
        '
        'usrClassicTraitLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitTraitsClassic)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "usrClassicTraitLists"
        Me.Size = New System.Drawing.Size(679, 469)
        Me.splitTraitsClassic.Panel1.ResumeLayout(False)
        Me.splitTraitsClassic.Panel2.ResumeLayout(False)
        CType(Me.splitTraitsClassic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitTraitsClassic.ResumeLayout(False)
        Me.pnlLibrary.ResumeLayout(False)
        Me.pnlSysStuff.ResumeLayout(False)
        Me.menuLibraryRightClick.ResumeLayout(False)
        Me.pnlLibraryItems.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlCharStuff.ResumeLayout(False)
        Me.pnlCharStuff.PerformLayout()
        Me.popupRightClick.ResumeLayout(False)
        Me.pnlCharacterItems.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.pnlNoShowCats.ResumeLayout(False)
        Me.pnlCategory.ResumeLayout(False)
        Me.pnlWarning.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
