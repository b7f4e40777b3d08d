<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrBonusBuilder
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrBonusBuilder))
        Me.txtBonus = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlHouse = New System.Windows.Forms.FlowLayoutPanel
        Me.lblButton = New System.Windows.Forms.Label
        Me.bblGivesOrGains = New GCA5.MiserBBCodeImageLabel
        Me.bblValue = New GCA5.MiserBBCodeImageLabel
        Me.bblFixedOrLeveled = New GCA5.MiserBBCodeImageLabel
        Me.bblFrom = New GCA5.MiserBBCodeImageLabel
        Me.bblToFrom = New GCA5.MiserBBCodeImageLabel
        Me.bblTargetTag = New GCA5.MiserBBCodeImageLabel
        Me.bblOf = New GCA5.MiserBBCodeImageLabel
        Me.bblAppliesTo = New GCA5.MiserBBCodeImageLabel
        Me.bblListAs = New GCA5.MiserBBCodeImageLabel
        Me.bblWhen = New GCA5.MiserBBCodeImageLabel
        Me.bblOnlyIf = New GCA5.MiserBBCodeImageLabel
        Me.bblUnless = New GCA5.MiserBBCodeImageLabel
        Me.bblClass = New GCA5.MiserBBCodeImageLabel
        Me.pnlInfo = New System.Windows.Forms.Panel
        Me.bblInfo = New GCA5.MiserBBCodeLabel
        Me.mnuAppliesTo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuGivesGains = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImGivingThisBonusToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImGainingThisBonusFromToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFixedOrLeveled = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AsAFixedValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AsAPerlevelValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSomeValues = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTargetTag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOnlyIf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveThisExceptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnless = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveTheUnlessClauseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuClass = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveTheBonusClassesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuButton = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblGives = New System.Windows.Forms.Label
        Me.lblGenerate = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.pnlHouse.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.mnuGivesGains.SuspendLayout()
        Me.mnuFixedOrLeveled.SuspendLayout()
        Me.mnuOnlyIf.SuspendLayout()
        Me.mnuUnless.SuspendLayout()
        Me.mnuClass.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtBonus
        '
        Me.txtBonus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBonus.Location = New System.Drawing.Point(106, 3)
        Me.txtBonus.Name = "txtBonus"
        Me.txtBonus.Size = New System.Drawing.Size(360, 20)
        Me.txtBonus.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Gives"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlHouse
        '
        Me.pnlHouse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHouse.AutoSize = True
        Me.pnlHouse.BackColor = System.Drawing.SystemColors.Window
        Me.pnlHouse.Controls.Add(Me.lblButton)
        Me.pnlHouse.Controls.Add(Me.bblGivesOrGains)
        Me.pnlHouse.Controls.Add(Me.bblValue)
        Me.pnlHouse.Controls.Add(Me.bblFixedOrLeveled)
        Me.pnlHouse.Controls.Add(Me.bblFrom)
        Me.pnlHouse.Controls.Add(Me.bblToFrom)
        Me.pnlHouse.Controls.Add(Me.bblTargetTag)
        Me.pnlHouse.Controls.Add(Me.bblOf)
        Me.pnlHouse.Controls.Add(Me.bblAppliesTo)
        Me.pnlHouse.Controls.Add(Me.bblListAs)
        Me.pnlHouse.Controls.Add(Me.bblWhen)
        Me.pnlHouse.Controls.Add(Me.bblOnlyIf)
        Me.pnlHouse.Controls.Add(Me.bblUnless)
        Me.pnlHouse.Controls.Add(Me.bblClass)
        Me.pnlHouse.Controls.Add(Me.pnlInfo)
        Me.pnlHouse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlHouse.Location = New System.Drawing.Point(106, 48)
        Me.pnlHouse.Name = "pnlHouse"
        Me.pnlHouse.Size = New System.Drawing.Size(363, 131)
        Me.pnlHouse.TabIndex = 7
        '
        'lblButton
        '
        Me.lblButton.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblButton.Image = My.Resources.Resources.alpha_16_gear
        Me.lblButton.Location = New System.Drawing.Point(3, 3)
        Me.lblButton.Margin = New System.Windows.Forms.Padding(3)
        Me.lblButton.Name = "lblButton"
        Me.lblButton.Size = New System.Drawing.Size(20, 18)
        Me.lblButton.TabIndex = 16
        Me.lblButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblButton, "Add or remove optional blocks")
        '
        'bblGivesOrGains
        '
        Me.bblGivesOrGains.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblGivesOrGains.Image = Nothing
        Me.bblGivesOrGains.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblGivesOrGains.Location = New System.Drawing.Point(29, 3)
        Me.bblGivesOrGains.Name = "bblGivesOrGains"
        Me.bblGivesOrGains.ScaleImage = False
        Me.bblGivesOrGains.Size = New System.Drawing.Size(122, 18)
        Me.bblGivesOrGains.TabIndex = 23
        Me.bblGivesOrGains.Text = "[color=red]I'm giving a bonus of[/color]"
        '
        'bblValue
        '
        Me.bblValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblValue.Image = Nothing
        Me.bblValue.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblValue.Location = New System.Drawing.Point(157, 3)
        Me.bblValue.Name = "bblValue"
        Me.bblValue.ScaleImage = False
        Me.bblValue.Size = New System.Drawing.Size(78, 18)
        Me.bblValue.TabIndex = 24
        Me.bblValue.Text = "[color=red]some value[/color]"
        '
        'bblFixedOrLeveled
        '
        Me.bblFixedOrLeveled.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblFixedOrLeveled.Image = Nothing
        Me.bblFixedOrLeveled.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblFixedOrLeveled.Location = New System.Drawing.Point(3, 27)
        Me.bblFixedOrLeveled.Name = "bblFixedOrLeveled"
        Me.bblFixedOrLeveled.ScaleImage = False
        Me.bblFixedOrLeveled.Size = New System.Drawing.Size(144, 18)
        Me.bblFixedOrLeveled.TabIndex = 25
        Me.bblFixedOrLeveled.Text = "as a one-time fixed value"
        '
        'bblFrom
        '
        Me.bblFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblFrom.Image = Nothing
        Me.bblFrom.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblFrom.Location = New System.Drawing.Point(153, 27)
        Me.bblFrom.Name = "bblFrom"
        Me.bblFrom.ScaleImage = False
        Me.bblFrom.Size = New System.Drawing.Size(54, 18)
        Me.bblFrom.TabIndex = 30
        Me.bblFrom.Text = "[color=red]FROM[/color]"
        '
        'bblToFrom
        '
        Me.bblToFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblToFrom.Image = Nothing
        Me.bblToFrom.ImageRight = My.Resources.Resources.alpha_1x16_blank
        Me.bblToFrom.Location = New System.Drawing.Point(213, 27)
        Me.bblToFrom.Name = "bblToFrom"
        Me.bblToFrom.ScaleImage = False
        Me.bblToFrom.Size = New System.Drawing.Size(34, 18)
        Me.bblToFrom.TabIndex = 28
        Me.bblToFrom.Text = "to the"
        '
        'bblTargetTag
        '
        Me.bblTargetTag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblTargetTag.Image = Nothing
        Me.bblTargetTag.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblTargetTag.Location = New System.Drawing.Point(253, 27)
        Me.bblTargetTag.Name = "bblTargetTag"
        Me.bblTargetTag.ScaleImage = False
        Me.bblTargetTag.Size = New System.Drawing.Size(45, 18)
        Me.bblTargetTag.TabIndex = 26
        Me.bblTargetTag.Text = "[color=blue]level[/color]"
        '
        'bblOf
        '
        Me.bblOf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblOf.Image = Nothing
        Me.bblOf.ImageRight = My.Resources.Resources.alpha_1x16_blank
        Me.bblOf.Location = New System.Drawing.Point(304, 27)
        Me.bblOf.Name = "bblOf"
        Me.bblOf.ScaleImage = False
        Me.bblOf.Size = New System.Drawing.Size(16, 18)
        Me.bblOf.TabIndex = 29
        Me.bblOf.Text = "of"
        '
        'bblAppliesTo
        '
        Me.bblAppliesTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblAppliesTo.Image = Nothing
        Me.bblAppliesTo.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblAppliesTo.Location = New System.Drawing.Point(3, 51)
        Me.bblAppliesTo.Name = "bblAppliesTo"
        Me.bblAppliesTo.ScaleImage = False
        Me.bblAppliesTo.Size = New System.Drawing.Size(67, 18)
        Me.bblAppliesTo.TabIndex = 22
        Me.bblAppliesTo.Text = "[color=red]TARGET[/color]"
        '
        'bblListAs
        '
        Me.bblListAs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblListAs.Image = CType(resources.GetObject("bblListAs.Image"), System.Drawing.Image)
        Me.bblListAs.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblListAs.Location = New System.Drawing.Point(76, 51)
        Me.bblListAs.Name = "bblListAs"
        Me.bblListAs.ScaleImage = False
        Me.bblListAs.Size = New System.Drawing.Size(109, 18)
        Me.bblListAs.TabIndex = 18
        Me.bblListAs.Text = "[color=blue]ListAs[/color] a bonus"
        '
        'bblWhen
        '
        Me.bblWhen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblWhen.Image = CType(resources.GetObject("bblWhen.Image"), System.Drawing.Image)
        Me.bblWhen.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblWhen.Location = New System.Drawing.Point(191, 51)
        Me.bblWhen.Name = "bblWhen"
        Me.bblWhen.ScaleImage = False
        Me.bblWhen.Size = New System.Drawing.Size(137, 18)
        Me.bblWhen.TabIndex = 19
        Me.bblWhen.Text = "[color=blue]When[/color] bonus applies"
        '
        'bblOnlyIf
        '
        Me.bblOnlyIf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblOnlyIf.Image = CType(resources.GetObject("bblOnlyIf.Image"), System.Drawing.Image)
        Me.bblOnlyIf.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblOnlyIf.Location = New System.Drawing.Point(3, 75)
        Me.bblOnlyIf.Name = "bblOnlyIf"
        Me.bblOnlyIf.ScaleImage = False
        Me.bblOnlyIf.Size = New System.Drawing.Size(116, 18)
        Me.bblOnlyIf.TabIndex = 21
        Me.bblOnlyIf.Text = "[color=blue]OnlyIf[/color] exception"
        '
        'bblUnless
        '
        Me.bblUnless.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblUnless.Image = My.Resources.Resources.alpha_16_cross
        Me.bblUnless.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblUnless.Location = New System.Drawing.Point(125, 75)
        Me.bblUnless.Name = "bblUnless"
        Me.bblUnless.ScaleImage = False
        Me.bblUnless.Size = New System.Drawing.Size(121, 18)
        Me.bblUnless.TabIndex = 20
        Me.bblUnless.Text = "[color=blue]Unless[/color] exception"
        '
        'bblClass
        '
        Me.bblClass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bblClass.Image = My.Resources.Resources.alpha_16_cross
        Me.bblClass.ImageRight = My.Resources.Resources.alpha_16_indicate_dropdown
        Me.bblClass.Location = New System.Drawing.Point(252, 75)
        Me.bblClass.Name = "bblClass"
        Me.bblClass.ScaleImage = False
        Me.bblClass.Size = New System.Drawing.Size(93, 18)
        Me.bblClass.TabIndex = 27
        Me.bblClass.Text = "[color=blue]Class[/color] class"
        '
        'pnlInfo
        '
        Me.pnlInfo.Controls.Add(Me.bblInfo)
        Me.pnlInfo.Location = New System.Drawing.Point(3, 99)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(357, 11)
        Me.pnlInfo.TabIndex = 15
        '
        'bblInfo
        '
        Me.bblInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.bblInfo.DrawLineRules = False
        Me.bblInfo.DrawTextBounds = False
        Me.bblInfo.Location = New System.Drawing.Point(0, 0)
        Me.bblInfo.Name = "bblInfo"
        Me.bblInfo.Size = New System.Drawing.Size(357, 14)
        Me.bblInfo.TabIndex = 14
        Me.bblInfo.Text = "Info"
        '
        'mnuAppliesTo
        '
        Me.mnuAppliesTo.Name = "mnuAppliesTo"
        Me.mnuAppliesTo.Size = New System.Drawing.Size(61, 4)
        '
        'mnuGivesGains
        '
        Me.mnuGivesGains.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImGivingThisBonusToToolStripMenuItem, Me.ImGainingThisBonusFromToolStripMenuItem})
        Me.mnuGivesGains.Name = "mnuGivesGains"
        Me.mnuGivesGains.Size = New System.Drawing.Size(222, 48)
        '
        'ImGivingThisBonusToToolStripMenuItem
        '
        Me.ImGivingThisBonusToToolStripMenuItem.Name = "ImGivingThisBonusToToolStripMenuItem"
        Me.ImGivingThisBonusToToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ImGivingThisBonusToToolStripMenuItem.Text = "I'm giving this bonus to"
        '
        'ImGainingThisBonusFromToolStripMenuItem
        '
        Me.ImGainingThisBonusFromToolStripMenuItem.Name = "ImGainingThisBonusFromToolStripMenuItem"
        Me.ImGainingThisBonusFromToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ImGainingThisBonusFromToolStripMenuItem.Text = "I'm gaining this bonus from"
        '
        'mnuFixedOrLeveled
        '
        Me.mnuFixedOrLeveled.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AsAFixedValueToolStripMenuItem, Me.AsAPerlevelValueToolStripMenuItem})
        Me.mnuFixedOrLeveled.Name = "mnuFixedOrLeveled"
        Me.mnuFixedOrLeveled.Size = New System.Drawing.Size(175, 48)
        '
        'AsAFixedValueToolStripMenuItem
        '
        Me.AsAFixedValueToolStripMenuItem.Name = "AsAFixedValueToolStripMenuItem"
        Me.AsAFixedValueToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.AsAFixedValueToolStripMenuItem.Text = "as a fixed value"
        '
        'AsAPerlevelValueToolStripMenuItem
        '
        Me.AsAPerlevelValueToolStripMenuItem.Name = "AsAPerlevelValueToolStripMenuItem"
        Me.AsAPerlevelValueToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.AsAPerlevelValueToolStripMenuItem.Text = "as a per-level value"
        '
        'mnuSomeValues
        '
        Me.mnuSomeValues.Name = "mnuSomeValues"
        Me.mnuSomeValues.Size = New System.Drawing.Size(61, 4)
        '
        'mnuTargetTag
        '
        Me.mnuTargetTag.Name = "mnuTargetTag"
        Me.mnuTargetTag.Size = New System.Drawing.Size(61, 4)
        '
        'mnuOnlyIf
        '
        Me.mnuOnlyIf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveThisExceptionToolStripMenuItem})
        Me.mnuOnlyIf.Name = "mnuOnlyIf"
        Me.mnuOnlyIf.Size = New System.Drawing.Size(209, 26)
        '
        'RemoveThisExceptionToolStripMenuItem
        '
        Me.RemoveThisExceptionToolStripMenuItem.Name = "RemoveThisExceptionToolStripMenuItem"
        Me.RemoveThisExceptionToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.RemoveThisExceptionToolStripMenuItem.Text = "Remove the OnlyIf clause"
        '
        'mnuUnless
        '
        Me.mnuUnless.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveTheUnlessClauseToolStripMenuItem})
        Me.mnuUnless.Name = "mnuUnless"
        Me.mnuUnless.Size = New System.Drawing.Size(211, 26)
        '
        'RemoveTheUnlessClauseToolStripMenuItem
        '
        Me.RemoveTheUnlessClauseToolStripMenuItem.Name = "RemoveTheUnlessClauseToolStripMenuItem"
        Me.RemoveTheUnlessClauseToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.RemoveTheUnlessClauseToolStripMenuItem.Text = "Remove the Unless clause"
        '
        'mnuClass
        '
        Me.mnuClass.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveTheBonusClassesToolStripMenuItem})
        Me.mnuClass.Name = "mnuClasses"
        Me.mnuClass.Size = New System.Drawing.Size(213, 26)
        '
        'RemoveTheBonusClassesToolStripMenuItem
        '
        Me.RemoveTheBonusClassesToolStripMenuItem.Name = "RemoveTheBonusClassesToolStripMenuItem"
        Me.RemoveTheBonusClassesToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.RemoveTheBonusClassesToolStripMenuItem.Text = "Remove the bonus classes"
        '
        'mnuButton
        '
        Me.mnuButton.Name = "mnuButton"
        Me.mnuButton.Size = New System.Drawing.Size(61, 4)
        '
        'lblGives
        '
        Me.lblGives.Location = New System.Drawing.Point(6, 29)
        Me.lblGives.Margin = New System.Windows.Forms.Padding(3)
        Me.lblGives.Name = "lblGives"
        Me.lblGives.Size = New System.Drawing.Size(94, 13)
        Me.lblGives.TabIndex = 10
        Me.lblGives.Text = "Generates"
        Me.lblGives.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGenerate
        '
        Me.lblGenerate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGenerate.Location = New System.Drawing.Point(106, 29)
        Me.lblGenerate.Margin = New System.Windows.Forms.Padding(3)
        Me.lblGenerate.Name = "lblGenerate"
        Me.lblGenerate.Size = New System.Drawing.Size(360, 13)
        Me.lblGenerate.TabIndex = 11
        Me.lblGenerate.Text = "a bonus"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Builder"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.btnDelete)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblGives)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(103, 182)
        Me.Panel1.TabIndex = 13
        '
        'btnDelete
        '
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDelete.Location = New System.Drawing.Point(0, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(23, 23)
        Me.btnDelete.TabIndex = 13
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'usrBonusBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblGenerate)
        Me.Controls.Add(Me.pnlHouse)
        Me.Controls.Add(Me.txtBonus)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "usrBonusBuilder"
        Me.Size = New System.Drawing.Size(466, 182)
        Me.pnlHouse.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.mnuGivesGains.ResumeLayout(False)
        Me.mnuFixedOrLeveled.ResumeLayout(False)
        Me.mnuOnlyIf.ResumeLayout(False)
        Me.mnuUnless.ResumeLayout(False)
        Me.mnuClass.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBonus As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlHouse As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents mnuAppliesTo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuGivesGains As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImGivingThisBonusToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImGainingThisBonusFromToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFixedOrLeveled As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AsAFixedValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AsAPerlevelValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSomeValues As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTargetTag As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOnlyIf As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveThisExceptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnless As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveTheUnlessClauseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClass As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveTheBonusClassesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblButton As System.Windows.Forms.Label
    Friend WithEvents mnuButton As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblGives As System.Windows.Forms.Label
    Friend WithEvents lblGenerate As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents bblListAs As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblWhen As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblUnless As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblOnlyIf As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblAppliesTo As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblGivesOrGains As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblValue As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblFixedOrLeveled As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblTargetTag As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblClass As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblToFrom As GCA5.MiserBBCodeImageLabel
    Friend WithEvents bblOf As GCA5.MiserBBCodeImageLabel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents bblInfo As MiserBBCodeLabel
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents bblFrom As GCA5.MiserBBCodeImageLabel

End Class
