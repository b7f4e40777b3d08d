<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResync
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResync))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlCentral = New System.Windows.Forms.Panel()
        Me.pnlTraits = New System.Windows.Forms.GroupBox()
        Me.pnlTraitOptions = New System.Windows.Forms.Panel()
        Me.pnlRestrictions = New System.Windows.Forms.GroupBox()
        Me.MiserAutoHeightLabel3 = New MiserAutoHeightLabel()
        Me.chkRestrictDamage = New System.Windows.Forms.CheckBox()
        Me.chkRestrictCats = New System.Windows.Forms.CheckBox()
        Me.btnTraitsNone = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnTraitsAll = New System.Windows.Forms.Button()
        Me.pnlGeneral = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkSkillTypes = New System.Windows.Forms.CheckBox()
        Me.chkBonusClasses = New System.Windows.Forms.CheckBox()
        Me.chkDamageList = New System.Windows.Forms.CheckBox()
        Me.chkSymbols = New System.Windows.Forms.CheckBox()
        Me.chkDamageBreaks = New System.Windows.Forms.CheckBox()
        Me.chkBody = New System.Windows.Forms.CheckBox()
        Me.chkCategories = New System.Windows.Forms.CheckBox()
        Me.chkGroups = New System.Windows.Forms.CheckBox()
        Me.btnGeneralNone = New System.Windows.Forms.Button()
        Me.btnGeneralAll = New System.Windows.Forms.Button()
        Me.lblIntro = New System.Windows.Forms.Label()
        Me.MiserAutoHeightLabel2 = New MiserAutoHeightLabel()
        Me.MiserAutoHeightLabel1 = New MiserAutoHeightLabel()
        Me.blockExplainer = New MiserOptionsBlock()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkExplainer = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.pnlCentral.SuspendLayout()
        Me.pnlTraits.SuspendLayout()
        Me.pnlTraitOptions.SuspendLayout()
        Me.pnlRestrictions.SuspendLayout()
        Me.pnlGeneral.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.pnlCentral)
        Me.Panel1.Controls.Add(Me.lblIntro)
        Me.Panel1.Controls.Add(Me.MiserAutoHeightLabel2)
        Me.Panel1.Controls.Add(Me.MiserAutoHeightLabel1)
        Me.Panel1.Controls.Add(Me.blockExplainer)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(461, 428)
        Me.Panel1.TabIndex = 0
        '
        'pnlCentral
        '
        Me.pnlCentral.Controls.Add(Me.pnlTraits)
        Me.pnlCentral.Controls.Add(Me.pnlGeneral)
        Me.pnlCentral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCentral.Location = New System.Drawing.Point(3, 168)
        Me.pnlCentral.Name = "pnlCentral"
        Me.pnlCentral.Size = New System.Drawing.Size(455, 177)
        Me.pnlCentral.TabIndex = 66
        '
        'pnlTraits
        '
        Me.pnlTraits.Controls.Add(Me.pnlTraitOptions)
        Me.pnlTraits.Controls.Add(Me.btnTraitsNone)
        Me.pnlTraits.Controls.Add(Me.btnTraitsAll)
        Me.pnlTraits.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTraits.Location = New System.Drawing.Point(153, 0)
        Me.pnlTraits.Name = "pnlTraits"
        Me.pnlTraits.Size = New System.Drawing.Size(290, 177)
        Me.pnlTraits.TabIndex = 1
        Me.pnlTraits.TabStop = False
        Me.pnlTraits.Text = "Traits"
        '
        'pnlTraitOptions
        '
        Me.pnlTraitOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTraitOptions.AutoScroll = True
        Me.pnlTraitOptions.Controls.Add(Me.pnlRestrictions)
        Me.pnlTraitOptions.Location = New System.Drawing.Point(6, 19)
        Me.pnlTraitOptions.Name = "pnlTraitOptions"
        Me.pnlTraitOptions.Size = New System.Drawing.Size(278, 123)
        Me.pnlTraitOptions.TabIndex = 0
        '
        'pnlRestrictions
        '
        Me.pnlRestrictions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlRestrictions.Controls.Add(Me.MiserAutoHeightLabel3)
        Me.pnlRestrictions.Controls.Add(Me.chkRestrictDamage)
        Me.pnlRestrictions.Controls.Add(Me.chkRestrictCats)
        Me.pnlRestrictions.Enabled = False
        Me.pnlRestrictions.Location = New System.Drawing.Point(152, 3)
        Me.pnlRestrictions.Name = "pnlRestrictions"
        Me.pnlRestrictions.Size = New System.Drawing.Size(123, 123)
        Me.pnlRestrictions.TabIndex = 61
        Me.pnlRestrictions.TabStop = False
        Me.pnlRestrictions.Text = "Restricted To..."
        Me.pnlRestrictions.Visible = False
        '
        'MiserAutoHeightLabel3
        '
        Me.MiserAutoHeightLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel3.Location = New System.Drawing.Point(3, 62)
        Me.MiserAutoHeightLabel3.Name = "MiserAutoHeightLabel3"
        Me.MiserAutoHeightLabel3.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserAutoHeightLabel3.Size = New System.Drawing.Size(117, 106)
        Me.MiserAutoHeightLabel3.TabIndex = 62
        Me.MiserAutoHeightLabel3.Text = "If you check one or more of these boxes, then only those areas of each trait will" & _
            " be resynchronized, rather than the full trait."
        '
        'chkRestrictDamage
        '
        Me.chkRestrictDamage.AutoSize = True
        Me.chkRestrictDamage.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkRestrictDamage.Location = New System.Drawing.Point(3, 39)
        Me.chkRestrictDamage.Name = "chkRestrictDamage"
        Me.chkRestrictDamage.Padding = New System.Windows.Forms.Padding(3)
        Me.chkRestrictDamage.Size = New System.Drawing.Size(117, 23)
        Me.chkRestrictDamage.TabIndex = 61
        Me.chkRestrictDamage.Text = "Damage Tags"
        Me.chkRestrictDamage.UseVisualStyleBackColor = True
        '
        'chkRestrictCats
        '
        Me.chkRestrictCats.AutoSize = True
        Me.chkRestrictCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkRestrictCats.Location = New System.Drawing.Point(3, 16)
        Me.chkRestrictCats.Name = "chkRestrictCats"
        Me.chkRestrictCats.Padding = New System.Windows.Forms.Padding(3)
        Me.chkRestrictCats.Size = New System.Drawing.Size(117, 23)
        Me.chkRestrictCats.TabIndex = 60
        Me.chkRestrictCats.Text = "Categories"
        Me.chkRestrictCats.UseVisualStyleBackColor = True
        '
        'btnTraitsNone
        '
        Me.btnTraitsNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTraitsNone.ImageIndex = 1
        Me.btnTraitsNone.ImageList = Me.ImageList1
        Me.btnTraitsNone.Location = New System.Drawing.Point(72, 148)
        Me.btnTraitsNone.Name = "btnTraitsNone"
        Me.btnTraitsNone.Size = New System.Drawing.Size(60, 23)
        Me.btnTraitsNone.TabIndex = 2
        Me.btnTraitsNone.Text = "None"
        Me.btnTraitsNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnTraitsNone.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "button_16_checkbox_checked.bmp")
        Me.ImageList1.Images.SetKeyName(1, "button_16_checkbox_empty.bmp")
        '
        'btnTraitsAll
        '
        Me.btnTraitsAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTraitsAll.ImageIndex = 0
        Me.btnTraitsAll.ImageList = Me.ImageList1
        Me.btnTraitsAll.Location = New System.Drawing.Point(6, 148)
        Me.btnTraitsAll.Name = "btnTraitsAll"
        Me.btnTraitsAll.Size = New System.Drawing.Size(60, 23)
        Me.btnTraitsAll.TabIndex = 1
        Me.btnTraitsAll.Text = "All"
        Me.btnTraitsAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnTraitsAll.UseVisualStyleBackColor = True
        '
        'pnlGeneral
        '
        Me.pnlGeneral.Controls.Add(Me.Panel2)
        Me.pnlGeneral.Controls.Add(Me.btnGeneralNone)
        Me.pnlGeneral.Controls.Add(Me.btnGeneralAll)
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlGeneral.Location = New System.Drawing.Point(0, 0)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(153, 177)
        Me.pnlGeneral.TabIndex = 0
        Me.pnlGeneral.TabStop = False
        Me.pnlGeneral.Text = "General"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.chkSkillTypes)
        Me.Panel2.Controls.Add(Me.chkBonusClasses)
        Me.Panel2.Controls.Add(Me.chkDamageList)
        Me.Panel2.Controls.Add(Me.chkSymbols)
        Me.Panel2.Controls.Add(Me.chkDamageBreaks)
        Me.Panel2.Controls.Add(Me.chkBody)
        Me.Panel2.Controls.Add(Me.chkCategories)
        Me.Panel2.Controls.Add(Me.chkGroups)
        Me.Panel2.Location = New System.Drawing.Point(6, 19)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(141, 123)
        Me.Panel2.TabIndex = 0
        '
        'chkSkillTypes
        '
        Me.chkSkillTypes.AutoSize = True
        Me.chkSkillTypes.Location = New System.Drawing.Point(3, 3)
        Me.chkSkillTypes.Name = "chkSkillTypes"
        Me.chkSkillTypes.Size = New System.Drawing.Size(77, 17)
        Me.chkSkillTypes.TabIndex = 42
        Me.chkSkillTypes.Text = "Skill Types"
        Me.chkSkillTypes.UseVisualStyleBackColor = True
        '
        'chkBonusClasses
        '
        Me.chkBonusClasses.AutoSize = True
        Me.chkBonusClasses.Location = New System.Drawing.Point(3, 164)
        Me.chkBonusClasses.Name = "chkBonusClasses"
        Me.chkBonusClasses.Size = New System.Drawing.Size(95, 17)
        Me.chkBonusClasses.TabIndex = 61
        Me.chkBonusClasses.Text = "Bonus Classes"
        Me.chkBonusClasses.UseVisualStyleBackColor = True
        '
        'chkDamageList
        '
        Me.chkDamageList.AutoSize = True
        Me.chkDamageList.Location = New System.Drawing.Point(3, 26)
        Me.chkDamageList.Name = "chkDamageList"
        Me.chkDamageList.Size = New System.Drawing.Size(114, 17)
        Me.chkDamageList.TabIndex = 43
        Me.chkDamageList.Text = "Basic Damage List"
        Me.chkDamageList.UseVisualStyleBackColor = True
        '
        'chkSymbols
        '
        Me.chkSymbols.AutoSize = True
        Me.chkSymbols.Location = New System.Drawing.Point(3, 141)
        Me.chkSymbols.Name = "chkSymbols"
        Me.chkSymbols.Size = New System.Drawing.Size(65, 17)
        Me.chkSymbols.TabIndex = 60
        Me.chkSymbols.Text = "Symbols"
        Me.chkSymbols.UseVisualStyleBackColor = True
        '
        'chkDamageBreaks
        '
        Me.chkDamageBreaks.AutoSize = True
        Me.chkDamageBreaks.Location = New System.Drawing.Point(3, 49)
        Me.chkDamageBreaks.Name = "chkDamageBreaks"
        Me.chkDamageBreaks.Size = New System.Drawing.Size(127, 17)
        Me.chkDamageBreaks.TabIndex = 44
        Me.chkDamageBreaks.Text = "Damage Conversions"
        Me.chkDamageBreaks.UseVisualStyleBackColor = True
        '
        'chkBody
        '
        Me.chkBody.AutoSize = True
        Me.chkBody.Location = New System.Drawing.Point(3, 118)
        Me.chkBody.Name = "chkBody"
        Me.chkBody.Size = New System.Drawing.Size(50, 17)
        Me.chkBody.TabIndex = 47
        Me.chkBody.Text = "Body"
        Me.chkBody.UseVisualStyleBackColor = True
        '
        'chkCategories
        '
        Me.chkCategories.AutoSize = True
        Me.chkCategories.Location = New System.Drawing.Point(3, 72)
        Me.chkCategories.Name = "chkCategories"
        Me.chkCategories.Size = New System.Drawing.Size(76, 17)
        Me.chkCategories.TabIndex = 45
        Me.chkCategories.Text = "Categories"
        Me.chkCategories.UseVisualStyleBackColor = True
        '
        'chkGroups
        '
        Me.chkGroups.AutoSize = True
        Me.chkGroups.Location = New System.Drawing.Point(3, 95)
        Me.chkGroups.Name = "chkGroups"
        Me.chkGroups.Size = New System.Drawing.Size(60, 17)
        Me.chkGroups.TabIndex = 46
        Me.chkGroups.Text = "Groups"
        Me.chkGroups.UseVisualStyleBackColor = True
        '
        'btnGeneralNone
        '
        Me.btnGeneralNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralNone.ImageIndex = 1
        Me.btnGeneralNone.ImageList = Me.ImageList1
        Me.btnGeneralNone.Location = New System.Drawing.Point(72, 148)
        Me.btnGeneralNone.Name = "btnGeneralNone"
        Me.btnGeneralNone.Size = New System.Drawing.Size(60, 23)
        Me.btnGeneralNone.TabIndex = 2
        Me.btnGeneralNone.Text = "None"
        Me.btnGeneralNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGeneralNone.UseVisualStyleBackColor = True
        '
        'btnGeneralAll
        '
        Me.btnGeneralAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralAll.ImageIndex = 0
        Me.btnGeneralAll.ImageList = Me.ImageList1
        Me.btnGeneralAll.Location = New System.Drawing.Point(6, 148)
        Me.btnGeneralAll.Name = "btnGeneralAll"
        Me.btnGeneralAll.Size = New System.Drawing.Size(60, 23)
        Me.btnGeneralAll.TabIndex = 1
        Me.btnGeneralAll.Text = "All"
        Me.btnGeneralAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGeneralAll.UseVisualStyleBackColor = True
        '
        'lblIntro
        '
        Me.lblIntro.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblIntro.Location = New System.Drawing.Point(3, 145)
        Me.lblIntro.Margin = New System.Windows.Forms.Padding(3)
        Me.lblIntro.Name = "lblIntro"
        Me.lblIntro.Size = New System.Drawing.Size(455, 23)
        Me.lblIntro.TabIndex = 0
        Me.lblIntro.Text = "Select the character areas that you'd like to resynchronize:"
        '
        'MiserAutoHeightLabel2
        '
        Me.MiserAutoHeightLabel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MiserAutoHeightLabel2.Location = New System.Drawing.Point(3, 345)
        Me.MiserAutoHeightLabel2.Name = "MiserAutoHeightLabel2"
        Me.MiserAutoHeightLabel2.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserAutoHeightLabel2.Size = New System.Drawing.Size(455, 45)
        Me.MiserAutoHeightLabel2.TabIndex = 1
        Me.MiserAutoHeightLabel2.Text = resources.GetString("MiserAutoHeightLabel2.Text")
        '
        'MiserAutoHeightLabel1
        '
        Me.MiserAutoHeightLabel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MiserAutoHeightLabel1.Location = New System.Drawing.Point(3, 390)
        Me.MiserAutoHeightLabel1.Name = "MiserAutoHeightLabel1"
        Me.MiserAutoHeightLabel1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.MiserAutoHeightLabel1.Size = New System.Drawing.Size(455, 35)
        Me.MiserAutoHeightLabel1.TabIndex = 2
        Me.MiserAutoHeightLabel1.Text = "Clicking OK with no features checked will rebuild all bonuses and recalculate the" & _
            " character."
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label4)
        Me.blockExplainer.Controls.Add(Me.Label5)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Image = Nothing
        Me.blockExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainer.Location = New System.Drawing.Point(3, 3)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.ScaleImage = False
        Me.blockExplainer.ShowImage = False
        Me.blockExplainer.Size = New System.Drawing.Size(455, 142)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 67
        Me.blockExplainer.Title = "Using This Dialog"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label4.Location = New System.Drawing.Point(9, 20)
        Me.Label4.MaximumSize = New System.Drawing.Size(437, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(437, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(437, 45)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label5.Location = New System.Drawing.Point(9, 65)
        Me.Label5.MaximumSize = New System.Drawing.Size(437, 0)
        Me.Label5.MinimumSize = New System.Drawing.Size(437, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label5.Size = New System.Drawing.Size(437, 45)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 113)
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
        Me.btnOK.Location = New System.Drawing.Point(317, 446)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(398, 446)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmResync
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(485, 481)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmResync"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Resynchronize"
        Me.Panel1.ResumeLayout(False)
        Me.pnlCentral.ResumeLayout(False)
        Me.pnlTraits.ResumeLayout(False)
        Me.pnlTraitOptions.ResumeLayout(False)
        Me.pnlRestrictions.ResumeLayout(False)
        Me.pnlRestrictions.PerformLayout()
        Me.pnlGeneral.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblIntro As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkBody As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroups As System.Windows.Forms.CheckBox
    Friend WithEvents chkCategories As System.Windows.Forms.CheckBox
    Friend WithEvents chkDamageBreaks As System.Windows.Forms.CheckBox
    Friend WithEvents chkDamageList As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkillTypes As System.Windows.Forms.CheckBox
    Friend WithEvents btnGeneralNone As System.Windows.Forms.Button
    Friend WithEvents btnGeneralAll As System.Windows.Forms.Button
    Friend WithEvents pnlTraits As System.Windows.Forms.GroupBox
    Friend WithEvents pnlRestrictions As System.Windows.Forms.GroupBox
    Friend WithEvents chkRestrictDamage As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestrictCats As System.Windows.Forms.CheckBox
    Friend WithEvents pnlGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents btnTraitsNone As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnTraitsAll As System.Windows.Forms.Button
    Friend WithEvents MiserAutoHeightLabel2 As MiserAutoHeightLabel
    Friend WithEvents MiserAutoHeightLabel1 As MiserAutoHeightLabel
    Friend WithEvents MiserAutoHeightLabel3 As MiserAutoHeightLabel
    Friend WithEvents chkSymbols As System.Windows.Forms.CheckBox
    Friend WithEvents chkBonusClasses As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTraitOptions As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlCentral As System.Windows.Forms.Panel
    Friend WithEvents blockExplainer As MiserOptionsBlock
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox

End Class
