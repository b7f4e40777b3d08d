Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        '
        'btnPDFs
        '
        Me.btnPDFs.Location = New System.Drawing.Point(3, 3)
        Me.btnPDFs.Name = "btnPDFs"
        Me.btnPDFs.Size = New System.Drawing.Size(75, 23)
        Me.btnPDFs.TabIndex = 0
        Me.btnPDFs.Text = "PDFs"
        Me.btnPDFs.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.BackColor = System.Drawing.SystemColors.Info
        Me.Label45.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label45.Location = New System.Drawing.Point(9, 253)
        Me.Label45.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label45.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label45.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(388, 39)
        Me.Label45.TabIndex = 4
        Me.Label45.Text = resources.GetString("Label45.Text")
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.clrPDFLinkColor)
        Me.Panel26.Controls.Add(Me.Label48)
        Me.Panel26.Location = New System.Drawing.Point(9, 298)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(388, 21)
        Me.Panel26.TabIndex = 12
        '
        'clrPDFLinkColor
        '
        Me.clrPDFLinkColor.Color = System.Drawing.Color.Blue
        Me.clrPDFLinkColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clrPDFLinkColor.Location = New System.Drawing.Point(105, 0)
        Me.clrPDFLinkColor.Name = "clrPDFLinkColor"
        Me.clrPDFLinkColor.Size = New System.Drawing.Size(283, 21)
        Me.clrPDFLinkColor.TabIndex = 1
        '
        'Label48
        '
        Me.Label48.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label48.Location = New System.Drawing.Point(0, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(105, 21)
        Me.Label48.TabIndex = 0
        Me.Label48.Text = "Page link color"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkPDFUnderlineLinks
        '
        Me.chkPDFUnderlineLinks.AutoSize = True
        Me.chkPDFUnderlineLinks.Location = New System.Drawing.Point(9, 325)
        Me.chkPDFUnderlineLinks.Name = "chkPDFUnderlineLinks"
        Me.chkPDFUnderlineLinks.Size = New System.Drawing.Size(122, 17)
        Me.chkPDFUnderlineLinks.TabIndex = 5
        Me.chkPDFUnderlineLinks.Text = "Underline page links"
        Me.chkPDFUnderlineLinks.UseVisualStyleBackColor = True
        '
        'chkPDFBoldLinks
        '
        Me.chkPDFBoldLinks.AutoSize = True
        Me.chkPDFBoldLinks.Location = New System.Drawing.Point(9, 348)
        Me.chkPDFBoldLinks.Name = "chkPDFBoldLinks"
        Me.chkPDFBoldLinks.Size = New System.Drawing.Size(98, 17)
        Me.chkPDFBoldLinks.TabIndex = 6
        Me.chkPDFBoldLinks.Text = "Bold page links"
        Me.chkPDFBoldLinks.UseVisualStyleBackColor = True
        '
        'chkPDFDoubleClick
        '
        Me.chkPDFDoubleClick.AutoSize = True
        Me.chkPDFDoubleClick.Location = New System.Drawing.Point(9, 371)
        Me.chkPDFDoubleClick.Name = "chkPDFDoubleClick"
        Me.chkPDFDoubleClick.Size = New System.Drawing.Size(177, 17)
        Me.chkPDFDoubleClick.TabIndex = 7
        Me.chkPDFDoubleClick.Text = "Launch links with a double-click"
        Me.chkPDFDoubleClick.UseVisualStyleBackColor = True
        '
        'chkPDFNoHand
        '
        Me.chkPDFNoHand.AutoSize = True
        Me.chkPDFNoHand.Location = New System.Drawing.Point(9, 394)
        Me.chkPDFNoHand.Name = "chkPDFNoHand"
        Me.chkPDFNoHand.Size = New System.Drawing.Size(184, 17)
        Me.chkPDFNoHand.TabIndex = 8
        Me.chkPDFNoHand.Text = "Do not change the mouse pointer"
        Me.chkPDFNoHand.UseVisualStyleBackColor = True
        '
        'blockFolders
        '
        Me.blockFolders.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockFolders.ContentBackColor = System.Drawing.Color.White
        Me.blockFolders.Controls.Add(Me.Panel33)
        Me.blockFolders.Image = Nothing
        Me.blockFolders.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockFolders.Location = New System.Drawing.Point(3, 3353)
        Me.blockFolders.Name = "blockFolders"
        Me.blockFolders.Prompt = "Where to find your stuff."
        Me.blockFolders.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockFolders.PromptForeColor = System.Drawing.Color.Black
        Me.blockFolders.ScaleImage = False
        Me.blockFolders.ShowImage = False
        Me.blockFolders.Size = New System.Drawing.Size(406, 89)
        Me.blockFolders.SubduedTitle = True
        Me.blockFolders.TabIndex = 11
        Me.blockFolders.Title = "User Folders"
        Me.blockFolders.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockFolders.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.Label62)
        Me.Panel33.Controls.Add(Me.Panel34)
        Me.Panel33.Location = New System.Drawing.Point(9, 49)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(388, 31)
        Me.Panel33.TabIndex = 10
        '
        'Label62
        '
        Me.Label62.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label62.Location = New System.Drawing.Point(0, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(307, 31)
        Me.Label62.TabIndex = 1
        Me.Label62.Text = "You can specify default locations for your files on the Folder Locations dialog."
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.btnFolders)
        Me.Panel34.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel34.Location = New System.Drawing.Point(307, 0)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(81, 31)
        Me.Panel34.TabIndex = 2
        '
        'btnFolders
        '
        Me.btnFolders.Location = New System.Drawing.Point(3, 3)
        Me.btnFolders.Name = "btnFolders"
        Me.btnFolders.Size = New System.Drawing.Size(75, 23)
        Me.btnFolders.TabIndex = 0
        Me.btnFolders.Text = "Folders"
        Me.btnFolders.UseVisualStyleBackColor = True
        '
        'blockExperimental
        '
        Me.blockExperimental.BoxColor = System.Drawing.Color.Red
        Me.blockExperimental.ContentBackColor = System.Drawing.Color.White
        Me.blockExperimental.Controls.Add(Me.chkFilterLibraryListingsByNeeds)
        Me.blockExperimental.Controls.Add(Me.UsrWarningLabel4)
        Me.blockExperimental.Controls.Add(Me.chkStorePortraits)
        Me.blockExperimental.Controls.Add(Me.MiserWarningLabel4)
        Me.blockExperimental.Controls.Add(Me.chkAllowMiniModes)
        Me.blockExperimental.Controls.Add(Me.MiserWarningLabel6)
        Me.blockExperimental.Controls.Add(Me.MiserWarningLabel7)
        Me.blockExperimental.Image = Nothing
        Me.blockExperimental.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExperimental.Location = New System.Drawing.Point(3, 3448)
        Me.blockExperimental.Name = "blockExperimental"
        Me.blockExperimental.Prompt = "Stuff that may or may not work as well as desired, but might be interesting."
        Me.blockExperimental.PromptBackColor = System.Drawing.Color.MistyRose
        Me.blockExperimental.PromptForeColor = System.Drawing.Color.Black
        Me.blockExperimental.ScaleImage = False
        Me.blockExperimental.ShowImage = False
        Me.blockExperimental.Size = New System.Drawing.Size(406, 322)
        Me.blockExperimental.SubduedTitle = True
        Me.blockExperimental.TabIndex = 12
        Me.blockExperimental.Title = "Experimental Features"
        Me.blockExperimental.TitleBackColor = System.Drawing.Color.Red
        Me.blockExperimental.TitleForeColor = System.Drawing.Color.White
        '
        'chkFilterLibraryListingsByNeeds
        '
        Me.chkFilterLibraryListingsByNeeds.AutoSize = True
        Me.chkFilterLibraryListingsByNeeds.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkFilterLibraryListingsByNeeds.Location = New System.Drawing.Point(9, 49)
        Me.chkFilterLibraryListingsByNeeds.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkFilterLibraryListingsByNeeds.Name = "chkFilterLibraryListingsByNeeds"
        Me.chkFilterLibraryListingsByNeeds.Size = New System.Drawing.Size(350, 17)
        Me.chkFilterLibraryListingsByNeeds.TabIndex = 0
        Me.chkFilterLibraryListingsByNeeds.Text = "Show items in Library listings in light gray if prereqs aren't already met."
        Me.chkFilterLibraryListingsByNeeds.UseVisualStyleBackColor = True
        '
        'UsrWarningLabel4
        '
        Me.UsrWarningLabel4.BackColor = System.Drawing.SystemColors.Info
        Me.UsrWarningLabel4.ForeColor = System.Drawing.SystemColors.InfoText
        Me.UsrWarningLabel4.Image = My.Resources.Resources.alpha_16_warning
        Me.UsrWarningLabel4.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.UsrWarningLabel4.Location = New System.Drawing.Point(9, 66)
        Me.UsrWarningLabel4.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.UsrWarningLabel4.Name = "UsrWarningLabel4"
        Me.UsrWarningLabel4.ScaleImage = False
        Me.UsrWarningLabel4.Size = New System.Drawing.Size(388, 16)
        Me.UsrWarningLabel4.TabIndex = 3
        Me.UsrWarningLabel4.Text = "Library lists will update more slowly with this feature enabled."
        '
        'chkStorePortraits
        '
        Me.chkStorePortraits.AutoSize = True
        Me.chkStorePortraits.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkStorePortraits.Location = New System.Drawing.Point(9, 88)
        Me.chkStorePortraits.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkStorePortraits.Name = "chkStorePortraits"
        Me.chkStorePortraits.Size = New System.Drawing.Size(259, 17)
        Me.chkStorePortraits.TabIndex = 4
        Me.chkStorePortraits.Text = "Store character portraits within the character files."
        Me.chkStorePortraits.UseVisualStyleBackColor = True
        '
        'MiserWarningLabel4
        '
        Me.MiserWarningLabel4.BackColor = System.Drawing.SystemColors.Info
        Me.MiserWarningLabel4.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserWarningLabel4.Image = My.Resources.Resources.alpha_16_warning
        Me.MiserWarningLabel4.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel4.Location = New System.Drawing.Point(9, 105)
        Me.MiserWarningLabel4.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserWarningLabel4.Name = "MiserWarningLabel4"
        Me.MiserWarningLabel4.ScaleImage = False
        Me.MiserWarningLabel4.Size = New System.Drawing.Size(388, 39)
        Me.MiserWarningLabel4.TabIndex = 5
        Me.MiserWarningLabel4.Text = "Images are quite large compared to the text data used elsewhere in GCA. So be awa" & _
            "re that including the image may significantly increase the size of the saved cha" & _
            "racter file."
        '
        'chkAllowMiniModes
        '
        Me.chkAllowMiniModes.AutoSize = True
        Me.chkAllowMiniModes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkAllowMiniModes.Location = New System.Drawing.Point(9, 150)
        Me.chkAllowMiniModes.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkAllowMiniModes.Name = "chkAllowMiniModes"
        Me.chkAllowMiniModes.Size = New System.Drawing.Size(147, 17)
        Me.chkAllowMiniModes.TabIndex = 6
        Me.chkAllowMiniModes.Text = "Allow damage mini-modes"
        Me.chkAllowMiniModes.UseVisualStyleBackColor = True
        '
        'MiserWarningLabel6
        '
        Me.MiserWarningLabel6.BackColor = System.Drawing.SystemColors.Info
        Me.MiserWarningLabel6.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserWarningLabel6.Image = My.Resources.Resources.alpha_16_warning
        Me.MiserWarningLabel6.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel6.Location = New System.Drawing.Point(9, 167)
        Me.MiserWarningLabel6.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserWarningLabel6.Name = "MiserWarningLabel6"
        Me.MiserWarningLabel6.ScaleImage = False
        Me.MiserWarningLabel6.Size = New System.Drawing.Size(388, 91)
        Me.MiserWarningLabel6.TabIndex = 7
        Me.MiserWarningLabel6.Text = resources.GetString("MiserWarningLabel6.Text")
        '
        'MiserWarningLabel7
        '
        Me.MiserWarningLabel7.BackColor = System.Drawing.SystemColors.Info
        Me.MiserWarningLabel7.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserWarningLabel7.Image = My.Resources.Resources.alpha_16_watch
        Me.MiserWarningLabel7.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel7.Location = New System.Drawing.Point(9, 261)
        Me.MiserWarningLabel7.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserWarningLabel7.Name = "MiserWarningLabel7"
        Me.MiserWarningLabel7.ScaleImage = False
        Me.MiserWarningLabel7.Size = New System.Drawing.Size(388, 52)
        Me.MiserWarningLabel7.TabIndex = 8
        Me.MiserWarningLabel7.Text = resources.GetString("MiserWarningLabel7.Text")
        '
        'tabsItems
        '
        Me.tabsItems.Controls.Add(Me.tabProgramOptions)
        Me.tabsItems.Controls.Add(Me.tabDefaultChar)
        Me.tabsItems.Controls.Add(Me.tabCurChar)
        Me.tabsItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsItems.HotTrack = True
        Me.tabsItems.Location = New System.Drawing.Point(0, 0)
        Me.tabsItems.Name = "tabsItems"
        Me.tabsItems.ShowTabList = True
        Me.tabsItems.Size = New System.Drawing.Size(439, 455)
        Me.tabsItems.TabIndex = 5
        Me.tabsItems.TabsSpacing = 5
        Me.tabsItems.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.tabsItems.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        '
        'tabProgramOptions
        '
        Me.tabProgramOptions.Controls.Add(Me.FlowLayoutPanel1)
        Me.tabProgramOptions.Location = New System.Drawing.Point(1, 24)
        Me.tabProgramOptions.Name = "tabProgramOptions"
        Me.tabProgramOptions.Padding = New System.Windows.Forms.Padding(2)
        Me.tabProgramOptions.Size = New System.Drawing.Size(437, 430)
        Me.tabProgramOptions.TabIndex = 0
        Me.tabProgramOptions.Text = "Program Options"
        '
        'tabDefaultChar
        '
        Me.tabDefaultChar.Controls.Add(Me.FlowLayoutPanel3)
        Me.tabDefaultChar.Location = New System.Drawing.Point(1, 24)
        Me.tabDefaultChar.Name = "tabDefaultChar"
        Me.tabDefaultChar.Size = New System.Drawing.Size(437, 430)
        Me.tabDefaultChar.TabIndex = 1
        Me.tabDefaultChar.Text = "Default Character Options"
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.AutoScroll = True
        Me.FlowLayoutPanel3.BackColor = System.Drawing.SystemColors.Window
        Me.FlowLayoutPanel3.Controls.Add(Me.blockExplainer)
        Me.FlowLayoutPanel3.Controls.Add(Me.MiserOptionsBlock2)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockDefaultCharSettings)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockDefaultExportSheets)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockDefaultCharCampaign)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockDefaultCharActions)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockSymbols)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockLoadouts)
        Me.FlowLayoutPanel3.Controls.Add(Me.blockDefaultCharRules)
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(437, 430)
        Me.FlowLayoutPanel3.TabIndex = 0
        '
        'blockExplainer
        '
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label49)
        Me.blockExplainer.Controls.Add(Me.Label50)
        Me.blockExplainer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.blockExplainer.Image = Nothing
        Me.blockExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainer.Location = New System.Drawing.Point(3, 3)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.ScaleImage = False
        Me.blockExplainer.ShowImage = False
        Me.blockExplainer.Size = New System.Drawing.Size(406, 103)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 4
        Me.blockExplainer.Title = "Using This Tab"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.BackColor = System.Drawing.Color.Honeydew
        Me.Label49.ForeColor = System.Drawing.Color.Black
        Me.Label49.Location = New System.Drawing.Point(9, 23)
        Me.Label49.Margin = New System.Windows.Forms.Padding(3)
        Me.Label49.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label49.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(388, 26)
        Me.Label49.TabIndex = 1
        Me.Label49.Text = "Setting options on this tab changes how certain options are initialized when you c" & _
            "reate new characters."
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.BackColor = System.Drawing.Color.Honeydew
        Me.Label50.ForeColor = System.Drawing.Color.Black
        Me.Label50.Location = New System.Drawing.Point(9, 55)
        Me.Label50.Margin = New System.Windows.Forms.Padding(3)
        Me.Label50.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label50.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(388, 39)
        Me.Label50.TabIndex = 2
        Me.Label50.Text = resources.GetString("Label50.Text")
        '
        'MiserOptionsBlock2
        '
        Me.MiserOptionsBlock2.BoxColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock2.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock2.Controls.Add(Me.Panel21)
        Me.MiserOptionsBlock2.Image = Nothing
        Me.MiserOptionsBlock2.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserOptionsBlock2.Location = New System.Drawing.Point(3, 112)
        Me.MiserOptionsBlock2.Name = "MiserOptionsBlock2"
        Me.MiserOptionsBlock2.Prompt = "Default values for new characters."
        Me.MiserOptionsBlock2.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock2.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock2.ScaleImage = False
        Me.MiserOptionsBlock2.ShowImage = False
        Me.MiserOptionsBlock2.Size = New System.Drawing.Size(406, 85)
        Me.MiserOptionsBlock2.SubduedTitle = True
        Me.MiserOptionsBlock2.TabIndex = 3
        Me.MiserOptionsBlock2.Title = "Values"
        Me.MiserOptionsBlock2.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock2.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.txtDefaultPlayerName)
        Me.Panel21.Controls.Add(Me.Label41)
        Me.Panel21.Location = New System.Drawing.Point(9, 49)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(388, 27)
        Me.Panel21.TabIndex = 0
        '
        'txtDefaultPlayerName
        '
        Me.txtDefaultPlayerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultPlayerName.Location = New System.Drawing.Point(108, 3)
        Me.txtDefaultPlayerName.Name = "txtDefaultPlayerName"
        Me.txtDefaultPlayerName.Size = New System.Drawing.Size(277, 20)
        Me.txtDefaultPlayerName.TabIndex = 1
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(3, 6)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(99, 13)
        Me.Label41.TabIndex = 0
        Me.Label41.Text = "Player Name"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'blockDefaultCharSettings
        '
        Me.blockDefaultCharSettings.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharSettings.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultCharSettings.Controls.Add(Me.Panel20)
        Me.blockDefaultCharSettings.Image = Nothing
        Me.blockDefaultCharSettings.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDefaultCharSettings.Location = New System.Drawing.Point(3, 203)
        Me.blockDefaultCharSettings.Name = "blockDefaultCharSettings"
        Me.blockDefaultCharSettings.Prompt = "Default character sheets for new characters."
        Me.blockDefaultCharSettings.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockDefaultCharSettings.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultCharSettings.ScaleImage = False
        Me.blockDefaultCharSettings.ShowImage = False
        Me.blockDefaultCharSettings.Size = New System.Drawing.Size(406, 216)
        Me.blockDefaultCharSettings.SubduedTitle = True
        Me.blockDefaultCharSettings.TabIndex = 2
        Me.blockDefaultCharSettings.Title = "Character Sheets"
        Me.blockDefaultCharSettings.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharSettings.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.chkdDefaultAltSheets)
        Me.Panel20.Controls.Add(Me.cmbDefaultCharSheet)
        Me.Panel20.Controls.Add(Me.Label34)
        Me.Panel20.Controls.Add(Me.Label35)
        Me.Panel20.Location = New System.Drawing.Point(9, 49)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(388, 158)
        Me.Panel20.TabIndex = 0
        '
        'chkdDefaultAltSheets
        '
        Me.chkdDefaultAltSheets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkdDefaultAltSheets.CheckOnClick = True
        Me.chkdDefaultAltSheets.FormattingEnabled = True
        Me.chkdDefaultAltSheets.Location = New System.Drawing.Point(108, 30)
        Me.chkdDefaultAltSheets.Name = "chkdDefaultAltSheets"
        Me.chkdDefaultAltSheets.Size = New System.Drawing.Size(277, 124)
        Me.chkdDefaultAltSheets.Sorted = True
        Me.chkdDefaultAltSheets.TabIndex = 5
        '
        'cmbDefaultCharSheet
        '
        Me.cmbDefaultCharSheet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDefaultCharSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultCharSheet.FormattingEnabled = True
        Me.cmbDefaultCharSheet.Location = New System.Drawing.Point(108, 3)
        Me.cmbDefaultCharSheet.Name = "cmbDefaultCharSheet"
        Me.cmbDefaultCharSheet.Size = New System.Drawing.Size(277, 21)
        Me.cmbDefaultCharSheet.Sorted = True
        Me.cmbDefaultCharSheet.TabIndex = 3
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(3, 6)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(99, 13)
        Me.Label34.TabIndex = 2
        Me.Label34.Text = "Primary Sheet"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(3, 32)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(99, 13)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Alternative Sheets"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'blockDefaultExportSheets
        '
        Me.blockDefaultExportSheets.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultExportSheets.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultExportSheets.Controls.Add(Me.Panel28)
        Me.blockDefaultExportSheets.Image = Nothing
        Me.blockDefaultExportSheets.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDefaultExportSheets.Location = New System.Drawing.Point(3, 425)
        Me.blockDefaultExportSheets.Name = "blockDefaultExportSheets"
        Me.blockDefaultExportSheets.Prompt = "Default export sheets for new characters."
        Me.blockDefaultExportSheets.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockDefaultExportSheets.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultExportSheets.ScaleImage = False
        Me.blockDefaultExportSheets.ShowImage = False
        Me.blockDefaultExportSheets.Size = New System.Drawing.Size(406, 216)
        Me.blockDefaultExportSheets.SubduedTitle = True
        Me.blockDefaultExportSheets.TabIndex = 6
        Me.blockDefaultExportSheets.Title = "Export Sheets"
        Me.blockDefaultExportSheets.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultExportSheets.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.chkdDefaultAltExportSheets)
        Me.Panel28.Controls.Add(Me.cmbDefaultExportSheet)
        Me.Panel28.Controls.Add(Me.Label52)
        Me.Panel28.Controls.Add(Me.Label53)
        Me.Panel28.Location = New System.Drawing.Point(9, 49)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(388, 158)
        Me.Panel28.TabIndex = 0
        '
        'chkdDefaultAltExportSheets
        '
        Me.chkdDefaultAltExportSheets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkdDefaultAltExportSheets.CheckOnClick = True
        Me.chkdDefaultAltExportSheets.FormattingEnabled = True
        Me.chkdDefaultAltExportSheets.Location = New System.Drawing.Point(108, 30)
        Me.chkdDefaultAltExportSheets.Name = "chkdDefaultAltExportSheets"
        Me.chkdDefaultAltExportSheets.Size = New System.Drawing.Size(277, 124)
        Me.chkdDefaultAltExportSheets.Sorted = True
        Me.chkdDefaultAltExportSheets.TabIndex = 5
        '
        'cmbDefaultExportSheet
        '
        Me.cmbDefaultExportSheet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDefaultExportSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultExportSheet.FormattingEnabled = True
        Me.cmbDefaultExportSheet.Location = New System.Drawing.Point(108, 3)
        Me.cmbDefaultExportSheet.Name = "cmbDefaultExportSheet"
        Me.cmbDefaultExportSheet.Size = New System.Drawing.Size(277, 21)
        Me.cmbDefaultExportSheet.Sorted = True
        Me.cmbDefaultExportSheet.TabIndex = 3
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(3, 6)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(99, 13)
        Me.Label52.TabIndex = 2
        Me.Label52.Text = "Primary Sheet"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(3, 32)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(99, 13)
        Me.Label53.TabIndex = 4
        Me.Label53.Text = "Alternative Sheets"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'blockDefaultCharCampaign
        '
        Me.blockDefaultCharCampaign.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharCampaign.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel4)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel5)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel6)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Panel7)
        Me.blockDefaultCharCampaign.Controls.Add(Me.chkHasDisadLimit)
        Me.blockDefaultCharCampaign.Controls.Add(Me.chkHasQuirkLimit)
        Me.blockDefaultCharCampaign.Controls.Add(Me.Label19)
        Me.blockDefaultCharCampaign.Image = Nothing
        Me.blockDefaultCharCampaign.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDefaultCharCampaign.Location = New System.Drawing.Point(3, 647)
        Me.blockDefaultCharCampaign.Name = "blockDefaultCharCampaign"
        Me.blockDefaultCharCampaign.Prompt = "Default campaign settings for new characters."
        Me.blockDefaultCharCampaign.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockDefaultCharCampaign.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultCharCampaign.ScaleImage = False
        Me.blockDefaultCharCampaign.ShowImage = False
        Me.blockDefaultCharCampaign.Size = New System.Drawing.Size(406, 232)
        Me.blockDefaultCharCampaign.SubduedTitle = True
        Me.blockDefaultCharCampaign.TabIndex = 1
        Me.blockDefaultCharCampaign.Title = "Campaign"
        Me.blockDefaultCharCampaign.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharCampaign.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label23)
        Me.Panel4.Controls.Add(Me.txtTL)
        Me.Panel4.Location = New System.Drawing.Point(9, 49)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(388, 21)
        Me.Panel4.TabIndex = 0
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
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label21)
        Me.Panel5.Controls.Add(Me.txtBasePoints)
        Me.Panel5.Location = New System.Drawing.Point(9, 76)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(388, 21)
        Me.Panel5.TabIndex = 1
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
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lblDisadLimit)
        Me.Panel6.Controls.Add(Me.txtDisadLimit)
        Me.Panel6.Location = New System.Drawing.Point(9, 103)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(388, 21)
        Me.Panel6.TabIndex = 2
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
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.lblQuirkLimit)
        Me.Panel7.Controls.Add(Me.txtQuirkLimit)
        Me.Panel7.Location = New System.Drawing.Point(9, 130)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(388, 21)
        Me.Panel7.TabIndex = 3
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
        Me.chkHasDisadLimit.Location = New System.Drawing.Point(9, 157)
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
        Me.chkHasQuirkLimit.Location = New System.Drawing.Point(9, 180)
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
        Me.Label19.Location = New System.Drawing.Point(9, 197)
        Me.Label19.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label19.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label19.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(388, 26)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "Quirks are included in the Disadvantage Limit, but many GMs also want to limit ho" & _
            "w many Quirks are taken by characters. This setting reflects that."
        '
        'blockDefaultCharActions
        '
        Me.blockDefaultCharActions.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharActions.ContentBackColor = System.Drawing.Color.White
        Me.blockDefaultCharActions.Controls.Add(Me.chkCampaignOnNewChar)
        Me.blockDefaultCharActions.Controls.Add(Me.chkNewCharSetUserOrdering)
        Me.blockDefaultCharActions.Controls.Add(Me.UsrWarningLabel5)
        Me.blockDefaultCharActions.Image = Nothing
        Me.blockDefaultCharActions.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDefaultCharActions.Location = New System.Drawing.Point(3, 885)
        Me.blockDefaultCharActions.Name = "blockDefaultCharActions"
        Me.blockDefaultCharActions.Prompt = "What you want to happen when you create a new character."
        Me.blockDefaultCharActions.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockDefaultCharActions.PromptForeColor = System.Drawing.Color.Black
        Me.blockDefaultCharActions.ScaleImage = False
        Me.blockDefaultCharActions.ShowImage = False
        Me.blockDefaultCharActions.Size = New System.Drawing.Size(406, 124)
        Me.blockDefaultCharActions.SubduedTitle = True
        Me.blockDefaultCharActions.TabIndex = 0
        Me.blockDefaultCharActions.Title = "Interactions"
        Me.blockDefaultCharActions.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockDefaultCharActions.TitleForeColor = System.Drawing.Color.Black
        '
        'chkCampaignOnNewChar
        '
        Me.chkCampaignOnNewChar.AutoSize = True
        Me.chkCampaignOnNewChar.Location = New System.Drawing.Point(9, 49)
        Me.chkCampaignOnNewChar.Name = "chkCampaignOnNewChar"
        Me.chkCampaignOnNewChar.Size = New System.Drawing.Size(304, 17)
        Me.chkCampaignOnNewChar.TabIndex = 0
        Me.chkCampaignOnNewChar.Text = "Open Campaign Settings when a new character is created."
        Me.chkCampaignOnNewChar.UseVisualStyleBackColor = True
        '
        'chkNewCharSetUserOrdering
        '
        Me.chkNewCharSetUserOrdering.AutoSize = True
        Me.chkNewCharSetUserOrdering.Location = New System.Drawing.Point(9, 72)
        Me.chkNewCharSetUserOrdering.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkNewCharSetUserOrdering.Name = "chkNewCharSetUserOrdering"
        Me.chkNewCharSetUserOrdering.Size = New System.Drawing.Size(217, 17)
        Me.chkNewCharSetUserOrdering.TabIndex = 1
        Me.chkNewCharSetUserOrdering.Text = "Set character to use User Trait Ordering."
        Me.chkNewCharSetUserOrdering.UseVisualStyleBackColor = True
        '
        'UsrWarningLabel5
        '
        Me.UsrWarningLabel5.BackColor = System.Drawing.Color.MistyRose
        Me.UsrWarningLabel5.ForeColor = System.Drawing.Color.Black
        Me.UsrWarningLabel5.Image = My.Resources.Resources.alpha_16_warning
        Me.UsrWarningLabel5.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.UsrWarningLabel5.Location = New System.Drawing.Point(9, 89)
        Me.UsrWarningLabel5.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.UsrWarningLabel5.Name = "UsrWarningLabel5"
        Me.UsrWarningLabel5.ScaleImage = False
        Me.UsrWarningLabel5.Size = New System.Drawing.Size(388, 26)
        Me.UsrWarningLabel5.TabIndex = 16
        Me.UsrWarningLabel5.Text = "User Trait Ordering means that you are responsible for ordering the items on the " & _
            "character the way you want to see them."
        '
        'blockSymbols
        '
        Me.blockSymbols.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockSymbols.ContentBackColor = System.Drawing.Color.White
        Me.blockSymbols.Controls.Add(Me.chkShowCharacterTraitSymbols)
        Me.blockSymbols.Controls.Add(Me.Label93)
        Me.blockSymbols.Controls.Add(Me.chkFlagOverspentSkills)
        Me.blockSymbols.Controls.Add(Me.Label80)
        Me.blockSymbols.Controls.Add(Me.chkShowBreak)
        Me.blockSymbols.Controls.Add(Me.Label82)
        Me.blockSymbols.Controls.Add(Me.chkShowMalf)
        Me.blockSymbols.Controls.Add(Me.Label83)
        Me.blockSymbols.Controls.Add(Me.chkShowLC)
        Me.blockSymbols.Controls.Add(Me.Label86)
        Me.blockSymbols.Controls.Add(Me.chkApplyDBToActiveDefenses)
        Me.blockSymbols.Controls.Add(Me.Label91)
        Me.blockSymbols.Image = Nothing
        Me.blockSymbols.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockSymbols.Location = New System.Drawing.Point(3, 1015)
        Me.blockSymbols.Name = "blockSymbols"
        Me.blockSymbols.Prompt = "Options that affect what is shown to you and how it may be determined."
        Me.blockSymbols.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockSymbols.PromptForeColor = System.Drawing.Color.Black
        Me.blockSymbols.ScaleImage = False
        Me.blockSymbols.ShowImage = False
        Me.blockSymbols.Size = New System.Drawing.Size(406, 398)
        Me.blockSymbols.SubduedTitle = True
        Me.blockSymbols.TabIndex = 5
        Me.blockSymbols.Title = "Symbols and Optional Display"
        Me.blockSymbols.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockSymbols.TitleForeColor = System.Drawing.Color.Black
        '
        'chkShowCharacterTraitSymbols
        '
        Me.chkShowCharacterTraitSymbols.AutoSize = True
        Me.chkShowCharacterTraitSymbols.Location = New System.Drawing.Point(9, 49)
        Me.chkShowCharacterTraitSymbols.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkShowCharacterTraitSymbols.Name = "chkShowCharacterTraitSymbols"
        Me.chkShowCharacterTraitSymbols.Size = New System.Drawing.Size(216, 17)
        Me.chkShowCharacterTraitSymbols.TabIndex = 0
        Me.chkShowCharacterTraitSymbols.Text = "Show symbols for traits in Character lists."
        Me.chkShowCharacterTraitSymbols.UseVisualStyleBackColor = True
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.BackColor = System.Drawing.SystemColors.Info
        Me.Label93.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label93.Location = New System.Drawing.Point(9, 66)
        Me.Label93.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label93.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label93.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(388, 26)
        Me.Label93.TabIndex = 1
        Me.Label93.Text = "Symbols are the little icons that display information about a trait, such as Phys" & _
            "ical or Exotic."
        '
        'chkFlagOverspentSkills
        '
        Me.chkFlagOverspentSkills.AutoSize = True
        Me.chkFlagOverspentSkills.Location = New System.Drawing.Point(9, 98)
        Me.chkFlagOverspentSkills.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkFlagOverspentSkills.Name = "chkFlagOverspentSkills"
        Me.chkFlagOverspentSkills.Size = New System.Drawing.Size(181, 17)
        Me.chkFlagOverspentSkills.TabIndex = 2
        Me.chkFlagOverspentSkills.Text = "Flag overspent skills with an icon"
        Me.chkFlagOverspentSkills.UseVisualStyleBackColor = True
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.BackColor = System.Drawing.SystemColors.Info
        Me.Label80.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label80.Location = New System.Drawing.Point(9, 115)
        Me.Label80.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label80.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label80.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(388, 65)
        Me.Label80.TabIndex = 3
        Me.Label80.Text = resources.GetString("Label80.Text")
        '
        'chkShowBreak
        '
        Me.chkShowBreak.AutoSize = True
        Me.chkShowBreak.Location = New System.Drawing.Point(9, 186)
        Me.chkShowBreak.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkShowBreak.Name = "chkShowBreak"
        Me.chkShowBreak.Size = New System.Drawing.Size(213, 17)
        Me.chkShowBreak.TabIndex = 4
        Me.chkShowBreak.Text = "Show Break values for melee weapons."
        Me.chkShowBreak.UseVisualStyleBackColor = True
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.BackColor = System.Drawing.SystemColors.Info
        Me.Label82.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label82.Location = New System.Drawing.Point(9, 203)
        Me.Label82.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label82.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label82.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(388, 13)
        Me.Label82.TabIndex = 5
        Me.Label82.Text = "The Break value is an optional rule."
        '
        'chkShowMalf
        '
        Me.chkShowMalf.AutoSize = True
        Me.chkShowMalf.Location = New System.Drawing.Point(9, 222)
        Me.chkShowMalf.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkShowMalf.Name = "chkShowMalf"
        Me.chkShowMalf.Size = New System.Drawing.Size(210, 17)
        Me.chkShowMalf.TabIndex = 6
        Me.chkShowMalf.Text = "Show Malf values for ranged weapons."
        Me.chkShowMalf.UseVisualStyleBackColor = True
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.BackColor = System.Drawing.SystemColors.Info
        Me.Label83.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label83.Location = New System.Drawing.Point(9, 239)
        Me.Label83.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label83.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label83.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(388, 13)
        Me.Label83.TabIndex = 7
        Me.Label83.Text = "The Malf value is an optional rule."
        '
        'chkShowLC
        '
        Me.chkShowLC.AutoSize = True
        Me.chkShowLC.Location = New System.Drawing.Point(9, 258)
        Me.chkShowLC.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkShowLC.Name = "chkShowLC"
        Me.chkShowLC.Size = New System.Drawing.Size(203, 17)
        Me.chkShowLC.TabIndex = 8
        Me.chkShowLC.Text = "Show LC values for ranged weapons."
        Me.chkShowLC.UseVisualStyleBackColor = True
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.BackColor = System.Drawing.SystemColors.Info
        Me.Label86.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label86.Location = New System.Drawing.Point(9, 275)
        Me.Label86.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label86.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label86.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(388, 13)
        Me.Label86.TabIndex = 9
        Me.Label86.Text = "LC is typically not needed for reference in play."
        '
        'chkApplyDBToActiveDefenses
        '
        Me.chkApplyDBToActiveDefenses.AutoSize = True
        Me.chkApplyDBToActiveDefenses.Location = New System.Drawing.Point(9, 294)
        Me.chkApplyDBToActiveDefenses.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkApplyDBToActiveDefenses.Name = "chkApplyDBToActiveDefenses"
        Me.chkApplyDBToActiveDefenses.Size = New System.Drawing.Size(346, 17)
        Me.chkApplyDBToActiveDefenses.TabIndex = 10
        Me.chkApplyDBToActiveDefenses.Text = "Include your shield DB in the scores/levels for your active defenses."
        Me.chkApplyDBToActiveDefenses.UseVisualStyleBackColor = True
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        Me.Label91.BackColor = System.Drawing.SystemColors.Info
        Me.Label91.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label91.Location = New System.Drawing.Point(9, 311)
        Me.Label91.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label91.MaximumSize = New System.Drawing.Size(388, 0)
        Me.Label91.MinimumSize = New System.Drawing.Size(388, 0)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(388, 78)
        Me.Label91.TabIndex = 11
        Me.Label91.Text = resources.GetString("Label91.Text")
        '
        'blockLoadouts
        '
        Me.blockLoadouts.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockLoadouts.ContentBackColor = System.Drawing.Color.White
        Me.blockLoadouts.Controls.Add(Me.chkRenderNonLoadoutItemsInactive)
        Me.blockLoadouts.Controls.Add(Me.Label61)
        Me.blockLoadouts.Controls.Add(Me.chkGrayOutInactiveItems)
        Me.blockLoadouts.Controls.Add(Me.Label65)
        Me.blockLoadouts.Controls.Add(Me.chkIncludeUnassignedItemsInCurrentLoadout)
        Me.blockLoadouts.Controls.Add(Me.Label70)
        Me.blockLoadouts.Image = Nothing
        Me.blockLoadouts.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
    End Sub

End Class
