Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Label66.MaximumSize = New Size(388, 0)
        Label66.MinimumSize = New Size(388, 0)
        Label66.Name = "Label66"
        Label66.Size = New Size(388, 26)
        Label66.TabIndex = 5
        Label66.Text = "These values will be displayed after the basic movement rate, and will be separate" & _
            "d with a slash, like so: 4 / 8."
        '
        'chkAllowAutoTablet
        '
        chkAllowAutoTablet.AutoSize = True
        chkAllowAutoTablet.Location = New System.Drawing.Point(9, 210)
        chkAllowAutoTablet.Name = "chkAllowAutoTablet"
        chkAllowAutoTablet.Size = New Size(221, 17)
        chkAllowAutoTablet.TabIndex = 6
        chkAllowAutoTablet.Text = "Allow auto-setting Tablet mode on startup"
        chkAllowAutoTablet.UseVisualStyleBackColor = True
        '
        'Label60
        '
        Label60.AutoSize = True
        Label60.BackColor = System.Drawing.SystemColors.Info
        Label60.ForeColor = System.Drawing.SystemColors.InfoText
        Label60.Location = New System.Drawing.Point(9, 230)
        Label60.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label60.MaximumSize = New Size(388, 0)
        Label60.MinimumSize = New Size(388, 0)
        Label60.Name = "Label60"
        Label60.Size = New Size(388, 52)
        Label60.TabIndex = 7
        Label60.Text = resources.GetString("Label60.Text")
        '
        'chkAllowMultiRowTraitTabs
        '
        chkAllowMultiRowTraitTabs.AutoSize = True
        chkAllowMultiRowTraitTabs.Location = New System.Drawing.Point(9, 288)
        chkAllowMultiRowTraitTabs.Name = "chkAllowMultiRowTraitTabs"
        chkAllowMultiRowTraitTabs.Size = New Size(242, 17)
        chkAllowMultiRowTraitTabs.TabIndex = 8
        chkAllowMultiRowTraitTabs.Text = "Allow multiple rows of trait tabs in Classic View"
        chkAllowMultiRowTraitTabs.UseVisualStyleBackColor = True
        '
        'Label69
        '
        Label69.AutoSize = True
        Label69.BackColor = System.Drawing.SystemColors.Info
        Label69.ForeColor = System.Drawing.SystemColors.InfoText
        Label69.Location = New System.Drawing.Point(9, 308)
        Label69.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label69.MaximumSize = New Size(388, 0)
        Label69.MinimumSize = New Size(388, 0)
        Label69.Name = "Label69"
        Label69.Size = New Size(388, 52)
        Label69.TabIndex = 9
        Label69.Text = resources.GetString("Label69.Text")
        '
        'blockDisplay
        '
        blockDisplay.BoxColor = System.Drawing.Color.Gainsboro
        blockDisplay.ContentBackColor = System.Drawing.Color.White
        blockDisplay.Controls.Add(Me.chkShowSystemTraitSymbols)
        blockDisplay.Controls.Add(Me.Label51)
        blockDisplay.Controls.Add(Me.chkShowLibraryEQLC)
        blockDisplay.Controls.Add(Me.Label90)
        blockDisplay.Controls.Add(Me.chkShowEquipmentDisplayNameTL)
        blockDisplay.Controls.Add(Me.Label96)
        blockDisplay.Controls.Add(Me.chkAllowMultiLineTraitDisplay)
        blockDisplay.Controls.Add(Me.MiserWarningLabel2)
        blockDisplay.Controls.Add(Me.pnlHiddenTraitTranparency)
        blockDisplay.Controls.Add(Me.Label77)
        blockDisplay.Controls.Add(Me.pnlFormats)
        blockDisplay.Controls.Add(Me.pnlCatOverrideOnHighlight)
        blockDisplay.Image = Nothing
        blockDisplay.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockDisplay.Location = New System.Drawing.Point(3, 1353)
        blockDisplay.Name = "blockDisplay"
        blockDisplay.Prompt = "Options that affect how trait lists are displayed."
        blockDisplay.PromptBackColor = System.Drawing.Color.WhiteSmoke
        blockDisplay.PromptForeColor = System.Drawing.Color.Black
        blockDisplay.ScaleImage = False
        blockDisplay.ShowImage = False
        blockDisplay.Size = New Size(406, 669)
        blockDisplay.SubduedTitle = True
        blockDisplay.TabIndex = 0
        blockDisplay.Title = "Lists"
        blockDisplay.TitleBackColor = System.Drawing.Color.Gainsboro
        blockDisplay.TitleForeColor = System.Drawing.Color.Black
        '
        'chkShowSystemTraitSymbols
        '
        chkShowSystemTraitSymbols.AutoSize = True
        chkShowSystemTraitSymbols.Location = New System.Drawing.Point(9, 49)
        chkShowSystemTraitSymbols.Name = "chkShowSystemTraitSymbols"
        chkShowSystemTraitSymbols.Size = New Size(197, 17)
        chkShowSystemTraitSymbols.TabIndex = 0
        chkShowSystemTraitSymbols.Text = "Show symbols for traits in library lists."
        chkShowSystemTraitSymbols.UseVisualStyleBackColor = True
        '
        'Label51
        '
        Label51.AutoSize = True
        Label51.BackColor = System.Drawing.SystemColors.Info
        Label51.ForeColor = System.Drawing.SystemColors.InfoText
        Label51.Location = New System.Drawing.Point(9, 69)
        Label51.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label51.MaximumSize = New Size(388, 0)
        Label51.MinimumSize = New Size(388, 0)
        Label51.Name = "Label51"
        Label51.Size = New Size(388, 26)
        Label51.TabIndex = 1
        Label51.Text = "Symbols are the little icons that display information about a trait, such as Phys" & _
            "ical or Exotic."
        '
        'chkShowLibraryEQLC
        '
        chkShowLibraryEQLC.AutoSize = True
        chkShowLibraryEQLC.Location = New System.Drawing.Point(9, 101)
        chkShowLibraryEQLC.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkShowLibraryEQLC.Name = "chkShowLibraryEQLC"
        chkShowLibraryEQLC.Size = New Size(238, 17)
        chkShowLibraryEQLC.TabIndex = 2
        chkShowLibraryEQLC.Text = "Show an LC column for library equipment lists"
        chkShowLibraryEQLC.UseVisualStyleBackColor = True
        '
        'Label90
        '
        Label90.AutoSize = True
        Label90.BackColor = System.Drawing.SystemColors.Info
        Label90.ForeColor = System.Drawing.SystemColors.InfoText
        Label90.Location = New System.Drawing.Point(9, 118)
        Label90.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label90.MaximumSize = New Size(388, 0)
        Label90.MinimumSize = New Size(388, 0)
        Label90.Name = "Label90"
        Label90.Size = New Size(388, 26)
        Label90.TabIndex = 3
        Label90.Text = "Legality Class can be useful in some campaigns in limiting what items can be purc" & _
            "hased."
        '
        'chkShowEquipmentDisplayNameTL
        '
        chkShowEquipmentDisplayNameTL.AutoSize = True
        chkShowEquipmentDisplayNameTL.Location = New System.Drawing.Point(9, 150)
        chkShowEquipmentDisplayNameTL.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkShowEquipmentDisplayNameTL.Name = "chkShowEquipmentDisplayNameTL"
        chkShowEquipmentDisplayNameTL.Size = New Size(350, 17)
        chkShowEquipmentDisplayNameTL.TabIndex = 4
        chkShowEquipmentDisplayNameTL.Text = "Show /TLx as part of the display name of character equipment items."
        chkShowEquipmentDisplayNameTL.UseVisualStyleBackColor = True
        '
        'Label96
        '
        Label96.AutoSize = True
        Label96.BackColor = System.Drawing.SystemColors.Info
        Label96.ForeColor = System.Drawing.SystemColors.InfoText
        Label96.Location = New System.Drawing.Point(9, 167)
        Label96.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label96.MaximumSize = New Size(388, 0)
        Label96.MinimumSize = New Size(388, 0)
        Label96.Name = "Label96"
        Label96.Size = New Size(388, 39)
        Label96.TabIndex = 5
        Label96.Text = "GCA attempts to assign every equipment item a TL, but in most cases it's not impo" & _
            "rtant to know that since characters generally use items manufactured for their T" & _
            "L."
        '
        'chkAllowMultiLineTraitDisplay
        '
        chkAllowMultiLineTraitDisplay.AutoSize = True
        chkAllowMultiLineTraitDisplay.Location = New System.Drawing.Point(9, 212)
        chkAllowMultiLineTraitDisplay.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkAllowMultiLineTraitDisplay.Name = "chkAllowMultiLineTraitDisplay"
        chkAllowMultiLineTraitDisplay.Size = New Size(322, 17)
        chkAllowMultiLineTraitDisplay.TabIndex = 6
        chkAllowMultiLineTraitDisplay.Text = "Allow multi-line/word-wrapped trait names in character trait lists."
        chkAllowMultiLineTraitDisplay.UseVisualStyleBackColor = True
        '
        'MiserWarningLabel2
        '
        MiserWarningLabel2.BackColor = System.Drawing.SystemColors.Info
        MiserWarningLabel2.ForeColor = System.Drawing.SystemColors.InfoText
        MiserWarningLabel2.Image = My.Resources.Resources.alpha_16_warning
        MiserWarningLabel2.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        MiserWarningLabel2.Location = New System.Drawing.Point(9, 229)
        MiserWarningLabel2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        MiserWarningLabel2.Name = "MiserWarningLabel2"
        MiserWarningLabel2.ScaleImage = False
        MiserWarningLabel2.Size = New Size(388, 26)
        MiserWarningLabel2.TabIndex = 7
        MiserWarningLabel2.Text = "You may need to change tabs to force a full rebuild of a list to see the full cha" & _
            "nge."
        '
        'pnlHiddenTraitTranparency
        '
        pnlHiddenTraitTranparency.Controls.Add(Me.radTransparencyHeavy)
        pnlHiddenTraitTranparency.Controls.Add(Me.radTransparencyModerate)
        pnlHiddenTraitTranparency.Controls.Add(Me.radTransparencyMinor)
        pnlHiddenTraitTranparency.Controls.Add(Me.radTransparencyNone)
        pnlHiddenTraitTranparency.Controls.Add(Me.Label56)
        pnlHiddenTraitTranparency.Location = New System.Drawing.Point(9, 261)
        pnlHiddenTraitTranparency.Name = "pnlHiddenTraitTranparency"
        pnlHiddenTraitTranparency.Size = New Size(388, 82)
        pnlHiddenTraitTranparency.TabIndex = 8
        '
        'radTransparencyHeavy
        '
        radTransparencyHeavy.AutoSize = True
        radTransparencyHeavy.Dock = System.Windows.Forms.DockStyle.Top
        radTransparencyHeavy.Location = New System.Drawing.Point(0, 64)
        radTransparencyHeavy.Name = "radTransparencyHeavy"
        radTransparencyHeavy.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        radTransparencyHeavy.Size = New Size(388, 17)
        radTransparencyHeavy.TabIndex = 4
        radTransparencyHeavy.TabStop = True
        radTransparencyHeavy.Text = "Heavy (May be hard to read)"
        radTransparencyHeavy.UseVisualStyleBackColor = True
        '
        'radTransparencyModerate
        '
        radTransparencyModerate.AutoSize = True
        radTransparencyModerate.Dock = System.Windows.Forms.DockStyle.Top
        radTransparencyModerate.Location = New System.Drawing.Point(0, 47)
        radTransparencyModerate.Name = "radTransparencyModerate"
        radTransparencyModerate.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        radTransparencyModerate.Size = New Size(388, 17)
        radTransparencyModerate.TabIndex = 3
        radTransparencyModerate.TabStop = True
        radTransparencyModerate.Text = "Moderate (Recommended)"
        radTransparencyModerate.UseVisualStyleBackColor = True
        '
        'radTransparencyMinor
        '
        radTransparencyMinor.AutoSize = True
        radTransparencyMinor.Dock = System.Windows.Forms.DockStyle.Top
        radTransparencyMinor.Location = New System.Drawing.Point(0, 30)
        radTransparencyMinor.Name = "radTransparencyMinor"
        radTransparencyMinor.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        radTransparencyMinor.Size = New Size(388, 17)
        radTransparencyMinor.TabIndex = 2
        radTransparencyMinor.TabStop = True
        radTransparencyMinor.Text = "Minor (Very minor effect)"
        radTransparencyMinor.UseVisualStyleBackColor = True
        '
        'radTransparencyNone
        '
        radTransparencyNone.AutoSize = True
        radTransparencyNone.Dock = System.Windows.Forms.DockStyle.Top
        radTransparencyNone.Location = New System.Drawing.Point(0, 13)
        radTransparencyNone.Name = "radTransparencyNone"
        radTransparencyNone.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        radTransparencyNone.Size = New Size(388, 17)
        radTransparencyNone.TabIndex = 1
        radTransparencyNone.TabStop = True
        radTransparencyNone.Text = "None"
        radTransparencyNone.UseVisualStyleBackColor = True
        '
        'Label56
        '
        Label56.AutoSize = True
        Label56.Dock = System.Windows.Forms.DockStyle.Top
        Label56.Location = New System.Drawing.Point(0, 0)
        Label56.Margin = New System.Windows.Forms.Padding(3)
        Label56.Name = "Label56"
        Label56.Size = New Size(128, 13)
        Label56.TabIndex = 0
        Label56.Text = "Hidden trait transparency:"
        '
        'Label77
        '
        Label77.AutoSize = True
        Label77.BackColor = System.Drawing.SystemColors.Info
        Label77.ForeColor = System.Drawing.SystemColors.InfoText
        Label77.Location = New System.Drawing.Point(9, 346)
        Label77.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label77.MaximumSize = New Size(388, 0)
        Label77.MinimumSize = New Size(388, 0)
        Label77.Name = "Label77"
        Label77.Size = New Size(388, 39)
        Label77.TabIndex = 9
        Label77.Text = "Hidden traits can still be displayed. To remind you that they are normally hidden," & _
            " the text is drawn in a 'grayed out' style. Set the level of transparency GCA sh" & _
            "ould use."
        '
        'pnlFormats
        '
        pnlFormats.Controls.Add(Me.Label89)
        pnlFormats.Controls.Add(Me.Label88)
        pnlFormats.Controls.Add(Me.chkApplyFormatsToLibraryLists)
        pnlFormats.Controls.Add(Me.Label79)
        pnlFormats.Controls.Add(Me.txtFormatDollars)
        pnlFormats.Controls.Add(Me.chkFormatDollars)
        pnlFormats.Controls.Add(Me.chkFormatWeights)
        pnlFormats.Controls.Add(Me.txtFormatWeights)
        pnlFormats.Controls.Add(Me.Label78)
        pnlFormats.Location = New System.Drawing.Point(9, 391)
        pnlFormats.Name = "pnlFormats"
        pnlFormats.Size = New Size(388, 212)
        pnlFormats.TabIndex = 8
        '
        'Label89
        '
        Label89.AutoSize = True
        Label89.BackColor = System.Drawing.SystemColors.Info
        Label89.ForeColor = System.Drawing.SystemColors.InfoText
        Label89.Location = New System.Drawing.Point(0, 180)
        Label89.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label89.MaximumSize = New Size(388, 0)
        Label89.MinimumSize = New Size(388, 0)
        Label89.Name = "Label89"
        Label89.Size = New Size(388, 26)
        Label89.TabIndex = 2
        Label89.Text = "If you apply the formats to library lists, those columns will require more display" & _
            " space."
        '
        'Label88
        '
        Label88.AutoSize = True
        Label88.BackColor = System.Drawing.SystemColors.Info
        Label88.ForeColor = System.Drawing.SystemColors.InfoText
        Label88.Location = New System.Drawing.Point(0, 61)
        Label88.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label88.MaximumSize = New Size(388, 0)
        Label88.MinimumSize = New Size(388, 0)
        Label88.Name = "Label88"
        Label88.Size = New Size(388, 91)
        Label88.TabIndex = 0
        Label88.Text = resources.GetString("Label88.Text")
        '
        'chkApplyFormatsToLibraryLists
        '
        chkApplyFormatsToLibraryLists.AutoSize = True
        chkApplyFormatsToLibraryLists.Location = New System.Drawing.Point(3, 160)
        chkApplyFormatsToLibraryLists.Name = "chkApplyFormatsToLibraryLists"
        chkApplyFormatsToLibraryLists.Size = New Size(202, 17)
        chkApplyFormatsToLibraryLists.TabIndex = 1
        chkApplyFormatsToLibraryLists.Text = "Apply these formats to library lists also"
        chkApplyFormatsToLibraryLists.UseVisualStyleBackColor = True
        '
        'Label79
        '
        Label79.AutoSize = True
        Label79.BackColor = System.Drawing.SystemColors.Info
        Label79.ForeColor = System.Drawing.SystemColors.InfoText
        Label79.Location = New System.Drawing.Point(0, 63)
        Label79.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label79.MaximumSize = New Size(388, 0)
        Label79.MinimumSize = New Size(388, 0)
        Label79.Name = "Label79"
        Label79.Size = New Size(388, 91)
        Label79.TabIndex = 15
        Label79.Text = resources.GetString("Label79.Text")
        '
        'txtFormatDollars
        '
        txtFormatDollars.Location = New System.Drawing.Point(161, 40)
        txtFormatDollars.Name = "txtFormatDollars"
        txtFormatDollars.Size = New Size(100, 20)
        txtFormatDollars.TabIndex = 4
        '
        'chkFormatDollars
        '
        chkFormatDollars.AutoSize = True
        chkFormatDollars.Location = New System.Drawing.Point(3, 42)
        chkFormatDollars.Name = "chkFormatDollars"
        chkFormatDollars.Size = New Size(138, 17)
        chkFormatDollars.TabIndex = 3
        chkFormatDollars.Text = "Format equipment costs"
        chkFormatDollars.UseVisualStyleBackColor = True
        '
        'chkFormatWeights
        '
        chkFormatWeights.AutoSize = True
        chkFormatWeights.Location = New System.Drawing.Point(3, 19)
        chkFormatWeights.Name = "chkFormatWeights"
        chkFormatWeights.Size = New Size(149, 17)
        chkFormatWeights.TabIndex = 1
        chkFormatWeights.Text = "Format equipment weights"
        chkFormatWeights.UseVisualStyleBackColor = True
        '
        'txtFormatWeights
        '
        txtFormatWeights.Location = New System.Drawing.Point(161, 16)
        txtFormatWeights.Name = "txtFormatWeights"
        txtFormatWeights.Size = New Size(100, 20)
        txtFormatWeights.TabIndex = 2
        '
        'Label78
        '
        Label78.AutoSize = True
        Label78.Dock = System.Windows.Forms.DockStyle.Top
        Label78.Location = New System.Drawing.Point(0, 0)
        Label78.Margin = New System.Windows.Forms.Padding(3)
        Label78.Name = "Label78"
        Label78.Size = New Size(123, 13)
        Label78.TabIndex = 0
        Label78.Text = "Format displayed values:"
        '
        'pnlCatOverrideOnHighlight
        '
        pnlCatOverrideOnHighlight.Controls.Add(Me.cmbHighlightCatOverride)
        pnlCatOverrideOnHighlight.Controls.Add(Me.MiserAutoHeightLabel1)
        pnlCatOverrideOnHighlight.Location = New System.Drawing.Point(9, 609)
        pnlCatOverrideOnHighlight.Name = "pnlCatOverrideOnHighlight"
        pnlCatOverrideOnHighlight.Size = New Size(388, 51)
        pnlCatOverrideOnHighlight.TabIndex = 16
        '
        'cmbHighlightCatOverride
        '
        cmbHighlightCatOverride.Dock = System.Windows.Forms.DockStyle.Top
        cmbHighlightCatOverride.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmbHighlightCatOverride.FormattingEnabled = True
        cmbHighlightCatOverride.Items.AddRange(New Object() {"no", "any color", "yellow", "pink", "magenta", "lime", "cyan", "red", "green", "blue"})
        cmbHighlightCatOverride.Location = New System.Drawing.Point(0, 26)
        cmbHighlightCatOverride.Name = "cmbHighlightCatOverride"
        cmbHighlightCatOverride.Size = New Size(388, 21)
        cmbHighlightCatOverride.TabIndex = 1
        '
        'MiserAutoHeightLabel1
        '
        MiserAutoHeightLabel1.Dock = System.Windows.Forms.DockStyle.Top
        MiserAutoHeightLabel1.Location = New System.Drawing.Point(0, 0)
        MiserAutoHeightLabel1.Name = "MiserAutoHeightLabel1"
        MiserAutoHeightLabel1.Size = New Size(388, 26)
        MiserAutoHeightLabel1.TabIndex = 0
        MiserAutoHeightLabel1.Text = "Allow traits highlighted with a chosen color to remain displayed regardless of th" & _
            "e category selected."
        '
        'UsrOptionsBlock1
        '
        UsrOptionsBlock1.BoxColor = System.Drawing.Color.Gainsboro
        UsrOptionsBlock1.ContentBackColor = System.Drawing.Color.White
        UsrOptionsBlock1.Controls.Add(Me.cmbChildrenSortOrder)
        UsrOptionsBlock1.Controls.Add(Me.pnlChildrenSortOptions)
        UsrOptionsBlock1.Image = Nothing
        UsrOptionsBlock1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        UsrOptionsBlock1.Location = New System.Drawing.Point(3, 2028)
        UsrOptionsBlock1.Name = "UsrOptionsBlock1"
        UsrOptionsBlock1.Prompt = "These options apply specifically to child items in a parent-child relationship; t" & _
            "hey do not apply to listings of component items for templates or meta-traits."
        UsrOptionsBlock1.PromptBackColor = System.Drawing.Color.WhiteSmoke
        UsrOptionsBlock1.PromptForeColor = System.Drawing.Color.Black
        UsrOptionsBlock1.ScaleImage = False
        UsrOptionsBlock1.ShowImage = False
        UsrOptionsBlock1.Size = New Size(406, 195)
        UsrOptionsBlock1.SubduedTitle = True
        UsrOptionsBlock1.TabIndex = 6
        UsrOptionsBlock1.Title = "Child Items"
        UsrOptionsBlock1.TitleBackColor = System.Drawing.Color.Gainsboro
        UsrOptionsBlock1.TitleForeColor = System.Drawing.Color.Black
        '
        'cmbChildrenSortOrder
        '
        cmbChildrenSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmbChildrenSortOrder.FormattingEnabled = True
        cmbChildrenSortOrder.Items.AddRange(New Object() {"Sort descending.", "No sorting.", "Sort ascending."})
        cmbChildrenSortOrder.Location = New System.Drawing.Point(9, 61)
        cmbChildrenSortOrder.Name = "cmbChildrenSortOrder"
        cmbChildrenSortOrder.Size = New Size(388, 21)
        cmbChildrenSortOrder.TabIndex = 3
        '
        'pnlChildrenSortOptions
        '
        pnlChildrenSortOptions.Controls.Add(Me.txtChildrenTagForSorting)
        pnlChildrenSortOptions.Controls.Add(Me.radChildrenSortByTag)
        pnlChildrenSortOptions.Controls.Add(Me.chkChildrenGroupByType)
        pnlChildrenSortOptions.Controls.Add(Me.radChildrenSortByPoints)
        pnlChildrenSortOptions.Controls.Add(Me.radChildrenSortByName)
        pnlChildrenSortOptions.Location = New System.Drawing.Point(9, 88)
        pnlChildrenSortOptions.Name = "pnlChildrenSortOptions"
        pnlChildrenSortOptions.Size = New Size(388, 98)
        pnlChildrenSortOptions.TabIndex = 4
        '
        'txtChildrenTagForSorting
        '
        txtChildrenTagForSorting.Location = New System.Drawing.Point(121, 48)
        txtChildrenTagForSorting.Name = "txtChildrenTagForSorting"
        txtChildrenTagForSorting.Size = New Size(100, 20)
        txtChildrenTagForSorting.TabIndex = 3
        '
        'radChildrenSortByTag
        '
        radChildrenSortByTag.AutoSize = True
        radChildrenSortByTag.Location = New System.Drawing.Point(3, 49)
        radChildrenSortByTag.Name = "radChildrenSortByTag"
        radChildrenSortByTag.Size = New Size(79, 17)
        radChildrenSortByTag.TabIndex = 2
        radChildrenSortByTag.Text = "Sort by tag:"
        radChildrenSortByTag.UseVisualStyleBackColor = True
        '
        'chkChildrenGroupByType
        '
        chkChildrenGroupByType.AutoSize = True
        chkChildrenGroupByType.Location = New System.Drawing.Point(3, 74)
        chkChildrenGroupByType.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkChildrenGroupByType.Name = "chkChildrenGroupByType"
        chkChildrenGroupByType.Size = New Size(147, 17)
        chkChildrenGroupByType.TabIndex = 0
        chkChildrenGroupByType.Text = "Group child items by type."
        chkChildrenGroupByType.UseVisualStyleBackColor = True
        '
        'radChildrenSortByPoints
        '
        radChildrenSortByPoints.AutoSize = True
        radChildrenSortByPoints.Location = New System.Drawing.Point(3, 26)
        radChildrenSortByPoints.Name = "radChildrenSortByPoints"
        radChildrenSortByPoints.Size = New Size(92, 17)
        radChildrenSortByPoints.TabIndex = 1
        radChildrenSortByPoints.Text = "Sort by points."
        radChildrenSortByPoints.UseVisualStyleBackColor = True
        '
        'radChildrenSortByName
        '
        radChildrenSortByName.AutoSize = True
        radChildrenSortByName.Checked = True
        radChildrenSortByName.Location = New System.Drawing.Point(3, 3)
        radChildrenSortByName.Name = "radChildrenSortByName"
        radChildrenSortByName.Size = New Size(90, 17)
        radChildrenSortByName.TabIndex = 0
        radChildrenSortByName.TabStop = True
        radChildrenSortByName.Text = "Sort by name."
        radChildrenSortByName.UseVisualStyleBackColor = True
        '
        'blockModifiers
        '
        blockModifiers.BoxColor = System.Drawing.Color.Gainsboro
        blockModifiers.ContentBackColor = System.Drawing.Color.White
        blockModifiers.Controls.Add(Me.chkGroupTraitMods)
        blockModifiers.Controls.Add(Me.Label17)
        blockModifiers.Image = Nothing
        blockModifiers.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockModifiers.Location = New System.Drawing.Point(3, 2229)
        blockModifiers.Name = "blockModifiers"
        blockModifiers.Prompt = "Universal options for dealing with modifiers."
        blockModifiers.PromptBackColor = System.Drawing.Color.WhiteSmoke
        blockModifiers.PromptForeColor = System.Drawing.Color.Black
        blockModifiers.ScaleImage = False
        blockModifiers.ShowImage = False
        blockModifiers.Size = New Size(406, 140)
        blockModifiers.SubduedTitle = True
        blockModifiers.TabIndex = 7
        blockModifiers.Title = "Trait Modifiers"
        blockModifiers.TitleBackColor = System.Drawing.Color.Gainsboro
        blockModifiers.TitleForeColor = System.Drawing.Color.Black
        '
        'chkGroupTraitMods
        '
        chkGroupTraitMods.AutoSize = True
        chkGroupTraitMods.Location = New System.Drawing.Point(9, 49)
        chkGroupTraitMods.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkGroupTraitMods.Name = "chkGroupTraitMods"
        chkGroupTraitMods.Size = New Size(221, 17)
        chkGroupTraitMods.TabIndex = 0
        chkGroupTraitMods.Text = "Group trait modifiers by type before name."
        chkGroupTraitMods.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Label17.AutoSize = True
        Label17.BackColor = System.Drawing.SystemColors.Info
        Label17.ForeColor = System.Drawing.SystemColors.InfoText
        Label17.Location = New System.Drawing.Point(9, 66)
        Label17.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label17.MaximumSize = New Size(388, 0)
        Label17.MinimumSize = New Size(388, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(388, 65)
        Label17.TabIndex = 2
        Label17.Text = resources.GetString("Label17.Text")
        '
        'blockDupes
        '
        blockDupes.BoxColor = System.Drawing.Color.Gainsboro
        blockDupes.ContentBackColor = System.Drawing.Color.White
        blockDupes.Controls.Add(Me.MiserWarningLabel5)
        blockDupes.Controls.Add(Me.chkRefuseCultures)
        blockDupes.Controls.Add(Me.chkRefuseLanguages)
        blockDupes.Controls.Add(Me.chkRefuseFeatures)
        blockDupes.Controls.Add(Me.chkRefuseAds)
        blockDupes.Controls.Add(Me.chkRefusePerks)
        blockDupes.Controls.Add(Me.chkRefuseDisads)
        blockDupes.Controls.Add(Me.chkRefuseQuirks)
        blockDupes.Controls.Add(Me.chkRefuseSkills)
        blockDupes.Controls.Add(Me.chkRefuseSpells)
        blockDupes.Controls.Add(Me.chkRefuseEquipment)
        blockDupes.Controls.Add(Me.chkRefuseTemplates)
        blockDupes.Image = Nothing
        blockDupes.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockDupes.Location = New System.Drawing.Point(3, 2375)
        blockDupes.Name = "blockDupes"
        blockDupes.Prompt = "GCA generally prefers that you don't have a bunch of duplicate traits. That also t" & _
            "ends to be confusing for users. You can have GCA refuse duplicate traits automati" & _
            "cally."
        blockDupes.PromptBackColor = System.Drawing.Color.WhiteSmoke
        blockDupes.PromptForeColor = System.Drawing.Color.Black
        blockDupes.ScaleImage = False
        blockDupes.ShowImage = False
        blockDupes.Size = New Size(406, 349)
        blockDupes.SubduedTitle = True
        blockDupes.TabIndex = 8
        blockDupes.Title = "Duplicates"
        blockDupes.TitleBackColor = System.Drawing.Color.Gainsboro
        blockDupes.TitleForeColor = System.Drawing.Color.Black
        '
        'MiserWarningLabel5
        '
        MiserWarningLabel5.BackColor = System.Drawing.SystemColors.Info
        MiserWarningLabel5.ForeColor = System.Drawing.SystemColors.InfoText
        MiserWarningLabel5.Image = My.Resources.Resources.alpha_16_warning
        MiserWarningLabel5.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        MiserWarningLabel5.Location = New System.Drawing.Point(9, 71)
        MiserWarningLabel5.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        MiserWarningLabel5.Name = "MiserWarningLabel5"
        MiserWarningLabel5.ScaleImage = False
        MiserWarningLabel5.Size = New Size(388, 16)
        MiserWarningLabel5.TabIndex = 12
        MiserWarningLabel5.Text = "Duplicate attributes are never allowed."
        '
        'chkRefuseCultures
        '
        chkRefuseCultures.AutoSize = True
        chkRefuseCultures.Location = New System.Drawing.Point(9, 93)
        chkRefuseCultures.Name = "chkRefuseCultures"
        chkRefuseCultures.Size = New Size(199, 17)
        chkRefuseCultures.TabIndex = 1
        chkRefuseCultures.Text = "Refuse duplicate cultural familiarities."
        chkRefuseCultures.UseVisualStyleBackColor = True
        '
        'chkRefuseLanguages
        '
        chkRefuseLanguages.AutoSize = True
        chkRefuseLanguages.Location = New System.Drawing.Point(9, 116)
        chkRefuseLanguages.Name = "chkRefuseLanguages"
        chkRefuseLanguages.Size = New Size(161, 17)
        chkRefuseLanguages.TabIndex = 2
        chkRefuseLanguages.Text = "Refuse duplicate languages."
        chkRefuseLanguages.UseVisualStyleBackColor = True
        '
        'chkRefuseFeatures
        '
        chkRefuseFeatures.AutoSize = True
        chkRefuseFeatures.Location = New System.Drawing.Point(9, 139)
        chkRefuseFeatures.Name = "chkRefuseFeatures"
        chkRefuseFeatures.Size = New Size(150, 17)
        chkRefuseFeatures.TabIndex = 3
        chkRefuseFeatures.Text = "Refuse duplicate features."
        chkRefuseFeatures.UseVisualStyleBackColor = True
        '
        'chkRefuseAds
        '
        chkRefuseAds.AutoSize = True
        chkRefuseAds.Location = New System.Drawing.Point(9, 162)
        chkRefuseAds.Name = "chkRefuseAds"
        chkRefuseAds.Size = New Size(168, 17)
        chkRefuseAds.TabIndex = 4
        chkRefuseAds.Text = "Refuse duplicate advantages."
        chkRefuseAds.UseVisualStyleBackColor = True
        '
        'chkRefusePerks
        '
        chkRefusePerks.AutoSize = True
        chkRefusePerks.Location = New System.Drawing.Point(9, 185)
        chkRefusePerks.Name = "chkRefusePerks"
        chkRefusePerks.Size = New Size(138, 17)
        chkRefusePerks.TabIndex = 5
        chkRefusePerks.Text = "Refuse duplicate perks."
        chkRefusePerks.UseVisualStyleBackColor = True
        '
        'chkRefuseDisads
        '
        chkRefuseDisads.AutoSize = True
        chkRefuseDisads.Location = New System.Drawing.Point(9, 208)
        chkRefuseDisads.Name = "chkRefuseDisads"
        chkRefuseDisads.Size = New Size(181, 17)
        chkRefuseDisads.TabIndex = 6
        chkRefuseDisads.Text = "Refuse duplicate disadvantages."
        chkRefuseDisads.UseVisualStyleBackColor = True
        '
        'chkRefuseQuirks
        '
        chkRefuseQuirks.AutoSize = True
        chkRefuseQuirks.Location = New System.Drawing.Point(9, 231)
        chkRefuseQuirks.Name = "chkRefuseQuirks"
        chkRefuseQuirks.Size = New Size(140, 17)
        chkRefuseQuirks.TabIndex = 7
        chkRefuseQuirks.Text = "Refuse duplicate quirks."
        chkRefuseQuirks.UseVisualStyleBackColor = True
        '
        'chkRefuseSkills
        '
        chkRefuseSkills.AutoSize = True
        chkRefuseSkills.Location = New System.Drawing.Point(9, 254)
        chkRefuseSkills.Name = "chkRefuseSkills"
        chkRefuseSkills.Size = New Size(134, 17)
        chkRefuseSkills.TabIndex = 8
        chkRefuseSkills.Text = "Refuse duplicate skills."
        chkRefuseSkills.UseVisualStyleBackColor = True
        '
        'chkRefuseSpells
        '
        chkRefuseSpells.AutoSize = True
        chkRefuseSpells.Location = New System.Drawing.Point(9, 277)
        chkRefuseSpells.Name = "chkRefuseSpells"
        chkRefuseSpells.Size = New Size(138, 17)
        chkRefuseSpells.TabIndex = 9
        chkRefuseSpells.Text = "Refuse duplicate spells."
        chkRefuseSpells.UseVisualStyleBackColor = True
        '
        'chkRefuseEquipment
        '
        chkRefuseEquipment.AutoSize = True
        chkRefuseEquipment.Location = New System.Drawing.Point(9, 300)
        chkRefuseEquipment.Name = "chkRefuseEquipment"
        chkRefuseEquipment.Size = New Size(161, 17)
        chkRefuseEquipment.TabIndex = 10
        chkRefuseEquipment.Text = "Refuse duplicate equipment."
        chkRefuseEquipment.UseVisualStyleBackColor = True
        '
        'chkRefuseTemplates
        '
        chkRefuseTemplates.AutoSize = True
        chkRefuseTemplates.Location = New System.Drawing.Point(9, 323)
        chkRefuseTemplates.Name = "chkRefuseTemplates"
        chkRefuseTemplates.Size = New Size(157, 17)
        chkRefuseTemplates.TabIndex = 11
        chkRefuseTemplates.Text = "Refuse duplicate templates."
        chkRefuseTemplates.UseVisualStyleBackColor = True
        '
        'blockLogging
        '
        blockLogging.BoxColor = System.Drawing.Color.Gainsboro
        blockLogging.ContentBackColor = System.Drawing.Color.White
        blockLogging.Controls.Add(Me.chkVerboseBookProcessing)
        blockLogging.Controls.Add(Me.Label18)
        blockLogging.Controls.Add(Me.chkTrackBookTouches)
        blockLogging.Controls.Add(Me.Label33)
        blockLogging.Controls.Add(Me.MiserWarningLabel1)
        blockLogging.Image = Nothing
        blockLogging.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockLogging.Location = New System.Drawing.Point(3, 2730)
        blockLogging.Name = "blockLogging"
        blockLogging.Prompt = "What GCA should track and notify you about while loading and processing books for " & _
            "libraries."
        blockLogging.PromptBackColor = System.Drawing.Color.WhiteSmoke
        blockLogging.PromptForeColor = System.Drawing.Color.Black
        blockLogging.ScaleImage = False
        blockLogging.ShowImage = False
        blockLogging.Size = New Size(406, 191)
        blockLogging.SubduedTitle = True
        blockLogging.TabIndex = 9
        blockLogging.Title = "Book Processing"
        blockLogging.TitleBackColor = System.Drawing.Color.Gainsboro
        blockLogging.TitleForeColor = System.Drawing.Color.Black
        '
        'chkVerboseBookProcessing
        '
        chkVerboseBookProcessing.AutoSize = True
        chkVerboseBookProcessing.Location = New System.Drawing.Point(9, 61)
        chkVerboseBookProcessing.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkVerboseBookProcessing.Name = "chkVerboseBookProcessing"
        chkVerboseBookProcessing.Size = New Size(170, 17)
        chkVerboseBookProcessing.TabIndex = 0
        chkVerboseBookProcessing.Text = "Use verbose book processing."
        chkVerboseBookProcessing.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Label18.AutoSize = True
        Label18.BackColor = System.Drawing.SystemColors.Info
        Label18.ForeColor = System.Drawing.SystemColors.InfoText
        Label18.Location = New System.Drawing.Point(9, 78)
        Label18.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label18.MaximumSize = New Size(388, 0)
        Label18.MinimumSize = New Size(388, 0)
        Label18.Name = "Label18"
        Label18.Size = New Size(388, 26)
        Label18.TabIndex = 2
        Label18.Text = "Show all the various messages related to processing a book, such as duplicate tags" & _
            " or missing command targets."
        '
        'chkTrackBookTouches
        '
        chkTrackBookTouches.AutoSize = True
        chkTrackBookTouches.Location = New System.Drawing.Point(9, 110)
        chkTrackBookTouches.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        chkTrackBookTouches.Name = "chkTrackBookTouches"
        chkTrackBookTouches.Size = New Size(329, 17)
        chkTrackBookTouches.TabIndex = 3
        chkTrackBookTouches.Text = "Keep track of how available traits are modified by various books."
        chkTrackBookTouches.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Label33.AutoSize = True
        Label33.BackColor = System.Drawing.SystemColors.Info
        Label33.ForeColor = System.Drawing.SystemColors.InfoText
        Label33.Location = New System.Drawing.Point(9, 127)
        Label33.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label33.MaximumSize = New Size(388, 0)
        Label33.MinimumSize = New Size(388, 0)
        Label33.Name = "Label33"
        Label33.Size = New Size(388, 26)
        Label33.TabIndex = 4
        Label33.Text = "When you click on a trait in an Available list, you can see how it was modified an" & _
            "d changed under the Touches heading in the View Info pane."
        '
        'MiserWarningLabel1
        '
        MiserWarningLabel1.BackColor = System.Drawing.SystemColors.Info
        MiserWarningLabel1.ForeColor = System.Drawing.SystemColors.InfoText
        MiserWarningLabel1.Image = My.Resources.Resources.alpha_16_warning
        MiserWarningLabel1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        MiserWarningLabel1.Location = New System.Drawing.Point(9, 156)
        MiserWarningLabel1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        MiserWarningLabel1.Name = "MiserWarningLabel1"
        MiserWarningLabel1.ScaleImage = False
        MiserWarningLabel1.Size = New Size(388, 26)
        MiserWarningLabel1.TabIndex = 5
        MiserWarningLabel1.Text = "You will need to force a reload/rebuild of your libraries after turning on this o" & _
            "ption, because the required data is not otherwise collected."
        '
        'blockPDFs
        '
        blockPDFs.BoxColor = System.Drawing.Color.Gainsboro
        blockPDFs.ContentBackColor = System.Drawing.Color.White
        blockPDFs.Controls.Add(Me.Panel24)
        blockPDFs.Controls.Add(Me.Label39)
        blockPDFs.Controls.Add(Me.Label47)
        blockPDFs.Controls.Add(Me.Panel23)
        blockPDFs.Controls.Add(Me.Label40)
        blockPDFs.Controls.Add(Me.Label46)
        blockPDFs.Controls.Add(Me.Panel22)
        blockPDFs.Controls.Add(Me.Label45)
        blockPDFs.Controls.Add(Me.Panel26)
        blockPDFs.Controls.Add(Me.chkPDFUnderlineLinks)
        blockPDFs.Controls.Add(Me.chkPDFBoldLinks)
        blockPDFs.Controls.Add(Me.chkPDFDoubleClick)
        blockPDFs.Controls.Add(Me.chkPDFNoHand)
        blockPDFs.Image = Nothing
        blockPDFs.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        blockPDFs.Location = New System.Drawing.Point(3, 2927)
        blockPDFs.Name = "blockPDFs"
        blockPDFs.Prompt = "Settings related to launching PDFs from page numbers within GCA."
        blockPDFs.PromptBackColor = System.Drawing.Color.WhiteSmoke
        blockPDFs.PromptForeColor = System.Drawing.Color.Black
        blockPDFs.ScaleImage = False
        blockPDFs.ShowImage = False
        blockPDFs.Size = New Size(406, 420)
        blockPDFs.SubduedTitle = True
        blockPDFs.TabIndex = 10
        blockPDFs.Title = "PDF Launching"
        blockPDFs.TitleBackColor = System.Drawing.Color.Gainsboro
        blockPDFs.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel24
        '
        Panel24.Controls.Add(Me.txtPDFApp)
        Panel24.Controls.Add(Me.btnChangeLauncher)
        Panel24.Controls.Add(Me.Label43)
        Panel24.Location = New System.Drawing.Point(9, 49)
        Panel24.Name = "Panel24"
        Panel24.Size = New Size(388, 21)
        Panel24.TabIndex = 8
        '
        'txtPDFApp
        '
        txtPDFApp.Dock = System.Windows.Forms.DockStyle.Fill
        txtPDFApp.Location = New System.Drawing.Point(105, 0)
        txtPDFApp.Name = "txtPDFApp"
        txtPDFApp.Size = New Size(251, 20)
        txtPDFApp.TabIndex = 1
        '
        'btnChangeLauncher
        '
        btnChangeLauncher.Dock = System.Windows.Forms.DockStyle.Right
        btnChangeLauncher.Location = New System.Drawing.Point(356, 0)
        btnChangeLauncher.Name = "btnChangeLauncher"
        btnChangeLauncher.Size = New Size(32, 21)
        btnChangeLauncher.TabIndex = 2
        btnChangeLauncher.Text = "..."
        btnChangeLauncher.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Label43.Dock = System.Windows.Forms.DockStyle.Left
        Label43.Location = New System.Drawing.Point(0, 0)
        Label43.Name = "Label43"
        Label43.Size = New Size(105, 21)
        Label43.TabIndex = 0
        Label43.Text = "PDF reader"
        Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label39
        '
        Label39.AutoSize = True
        Label39.BackColor = System.Drawing.SystemColors.Info
        Label39.ForeColor = System.Drawing.SystemColors.InfoText
        Label39.Location = New System.Drawing.Point(9, 73)
        Label39.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label39.MaximumSize = New Size(388, 0)
        Label39.MinimumSize = New Size(388, 0)
        Label39.Name = "Label39"
        Label39.Size = New Size(388, 26)
        Label39.TabIndex = 0
        Label39.Text = "Enter the executable name for the PDF reader program that you use. For example, Ac" & _
            "robat Reader uses 'acrobat.exe'."
        '
        'Label47
        '
        Label47.AutoSize = True
        Label47.BackColor = System.Drawing.SystemColors.Info
        Label47.ForeColor = System.Drawing.SystemColors.InfoText
        Label47.Location = New System.Drawing.Point(9, 102)
        Label47.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label47.MaximumSize = New Size(388, 0)
        Label47.MinimumSize = New Size(388, 0)
        Label47.Name = "Label47"
        Label47.Size = New Size(388, 26)
        Label47.TabIndex = 1
        Label47.Text = "If you use a 'portable' or otherwise unregistered program, you may need to include" & _
            " the full path to it."
        '
        'Panel23
        '
        Panel23.Controls.Add(Me.txtPDFArgs)
        Panel23.Controls.Add(Me.Label42)
        Panel23.Location = New System.Drawing.Point(9, 134)
        Panel23.Name = "Panel23"
        Panel23.Size = New Size(388, 21)
        Panel23.TabIndex = 7
        '
        'txtPDFArgs
        '
        txtPDFArgs.Dock = System.Windows.Forms.DockStyle.Fill
        txtPDFArgs.Location = New System.Drawing.Point(105, 0)
        txtPDFArgs.Name = "txtPDFArgs"
        txtPDFArgs.Size = New Size(283, 20)
        txtPDFArgs.TabIndex = 1
        '
        'Label42
        '
        Label42.Dock = System.Windows.Forms.DockStyle.Left
        Label42.Location = New System.Drawing.Point(0, 0)
        Label42.Name = "Label42"
        Label42.Size = New Size(105, 21)
        Label42.TabIndex = 0
        Label42.Text = "Launch arguments"
        Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label40
        '
        Label40.AutoSize = True
        Label40.BackColor = System.Drawing.SystemColors.Info
        Label40.ForeColor = System.Drawing.SystemColors.InfoText
        Label40.Location = New System.Drawing.Point(9, 158)
        Label40.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label40.MaximumSize = New Size(388, 0)
        Label40.MinimumSize = New Size(388, 0)
        Label40.Name = "Label40"
        Label40.Size = New Size(388, 26)
        Label40.TabIndex = 2
        Label40.Text = "The launch arguments define how the PDF reader will open the PDF file, and to what " & _
            "page. For example, Acrobate Reader uses ' /A ""page=%page%"" ""%file%"" '. "
        '
        'Label46
        '
        Label46.AutoSize = True
        Label46.BackColor = System.Drawing.SystemColors.Info
        Label46.ForeColor = System.Drawing.SystemColors.InfoText
        Label46.Location = New System.Drawing.Point(9, 187)
        Label46.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Label46.MaximumSize = New Size(388, 0)
        Label46.MinimumSize = New Size(388, 0)
        Label46.Name = "Label46"
        Label46.Size = New Size(388, 26)
        Label46.TabIndex = 3
        Label46.Text = "GCA will replace %page% with the page number, and %file% with the file to be laun" & _
            "ched."
        '
        'Panel22
        '
        Panel22.Controls.Add(Me.Label44)
        Panel22.Controls.Add(Me.Panel25)
        Panel22.Location = New System.Drawing.Point(9, 219)
        Panel22.Name = "Panel22"
        Panel22.Size = New Size(388, 31)
        Panel22.TabIndex = 6
        '
        'Label44
        '
        Label44.Dock = System.Windows.Forms.DockStyle.Fill
        Label44.Location = New System.Drawing.Point(0, 0)
        Label44.Name = "Label44"
        Label44.Size = New Size(307, 31)
        Label44.TabIndex = 0
        Label44.Text = "You can specify locations and related data for your GURPS PDF files on the PDFs d" & _
            "ialog."
        Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel25
        '
        Panel25.Controls.Add(Me.btnPDFs)
        Panel25.Dock = System.Windows.Forms.DockStyle.Right
        Panel25.Location = New System.Drawing.Point(307, 0)
        Panel25.Name = "Panel25"
        Panel25.Size = New Size(81, 31)
        Panel25.TabIndex = 1
    End Sub
End Class
