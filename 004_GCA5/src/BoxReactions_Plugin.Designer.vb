<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxReactions_Plugin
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
        Me.components = New System.ComponentModel.Container()
        Dim StringFormat1 As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Dim StringFormat2 As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Dim StringFormat3 As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.lblSpacer2 = New System.Windows.Forms.Label()
        Me.lblSpacer1 = New System.Windows.Forms.Label()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BonusesByLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.boxOther = New GCA5.MiserOptionsBlock()
        Me.bblOtherText = New GCA5.MiserBBCodeLabel()
        Me.boxStatus = New GCA5.MiserOptionsBlock()
        Me.bblStatusText = New GCA5.MiserBBCodeLabel()
        Me.boxAppearance = New GCA5.MiserOptionsBlock()
        Me.bblAppearanceText = New GCA5.MiserBBCodeLabel()
        Me.pnlSurface.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.boxOther.SuspendLayout()
        Me.boxStatus.SuspendLayout()
        Me.boxAppearance.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.PaleTurquoise
        Me.pnlSurface.Controls.Add(Me.pnlContent)
        Me.pnlSurface.Controls.Add(Me.pnlTop)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSurface.Size = New System.Drawing.Size(298, 482)
        Me.pnlSurface.TabIndex = 3
        '
        'pnlContent
        '
        Me.pnlContent.AutoSize = True
        Me.pnlContent.BackColor = System.Drawing.Color.MintCream
        Me.pnlContent.Controls.Add(Me.boxOther)
        Me.pnlContent.Controls.Add(Me.lblSpacer2)
        Me.pnlContent.Controls.Add(Me.boxStatus)
        Me.pnlContent.Controls.Add(Me.lblSpacer1)
        Me.pnlContent.Controls.Add(Me.boxAppearance)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlContent.Location = New System.Drawing.Point(5, 25)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlContent.Size = New System.Drawing.Size(288, 230)
        Me.pnlContent.TabIndex = 11
        '
        'lblSpacer2
        '
        Me.lblSpacer2.BackColor = System.Drawing.Color.Lime
        Me.lblSpacer2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer2.Location = New System.Drawing.Point(5, 150)
        Me.lblSpacer2.Name = "lblSpacer2"
        Me.lblSpacer2.Size = New System.Drawing.Size(278, 5)
        Me.lblSpacer2.TabIndex = 4
        Me.lblSpacer2.Text = "Label1"
        '
        'lblSpacer1
        '
        Me.lblSpacer1.BackColor = System.Drawing.Color.Lime
        Me.lblSpacer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer1.Location = New System.Drawing.Point(5, 75)
        Me.lblSpacer1.Name = "lblSpacer1"
        Me.lblSpacer1.Size = New System.Drawing.Size(278, 5)
        Me.lblSpacer1.TabIndex = 3
        Me.lblSpacer1.Text = "Label1"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnOptions)
        Me.pnlTop.Controls.Add(Me.lblCaption)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(5, 5)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(288, 20)
        Me.pnlTop.TabIndex = 10
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Image = My.Resources.Resources.list_16a_gear
        Me.btnOptions.Location = New System.Drawing.Point(269, 3)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(16, 16)
        Me.btnOptions.TabIndex = 10
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'lblCaption
        '
        Me.lblCaption.AllowDrop = True
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCaption.ImageIndex = 0
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Margin = New System.Windows.Forms.Padding(3)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(288, 20)
        Me.lblCaption.TabIndex = 9
        Me.lblCaption.Text = "Reaction Modifiers"
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BonusesByLineToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(192, 26)
        '
        'BonusesByLineToolStripMenuItem
        '
        Me.BonusesByLineToolStripMenuItem.Name = "BonusesByLineToolStripMenuItem"
        Me.BonusesByLineToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.BonusesByLineToolStripMenuItem.Text = "Show Bonuses by Line"
        '
        'boxOther
        '
        Me.boxOther.BoxColor = System.Drawing.Color.Gainsboro
        Me.boxOther.ContentBackColor = System.Drawing.Color.White
        Me.boxOther.Controls.Add(Me.bblOtherText)
        Me.boxOther.Dock = System.Windows.Forms.DockStyle.Top
        Me.boxOther.Image = Nothing
        Me.boxOther.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.boxOther.Location = New System.Drawing.Point(5, 155)
        Me.boxOther.Name = "boxOther"
        Me.boxOther.Prompt = "Prompt Text Here"
        Me.boxOther.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.boxOther.PromptForeColor = System.Drawing.Color.Black
        Me.boxOther.ScaleImage = False
        Me.boxOther.ShowImage = False
        Me.boxOther.Size = New System.Drawing.Size(278, 70)
        Me.boxOther.SubduedTitle = False
        Me.boxOther.TabIndex = 2
        Me.boxOther.Title = "Other: +0"
        Me.boxOther.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.boxOther.TitleForeColor = System.Drawing.Color.Black
        '
        'bblOtherText
        '
        Me.bblOtherText.AccessibleName = ""
        Me.bblOtherText.DrawLineRules = False
        Me.bblOtherText.DrawTextBounds = False
        Me.bblOtherText.Location = New System.Drawing.Point(9, 51)
        Me.bblOtherText.Name = "bblOtherText"
        Me.bblOtherText.ParagraphExtraSpace = 0
        Me.bblOtherText.ParagraphSpacingFactor = 1.5!
        Me.bblOtherText.Size = New System.Drawing.Size(260, 10)
        StringFormat1.Alignment = System.Drawing.StringAlignment.Near
        StringFormat1.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
            Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        StringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat1.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat1.Trimming = System.Drawing.StringTrimming.None
        Me.bblOtherText.StringFormat = StringFormat1
        Me.bblOtherText.TabIndex = 1
        Me.bblOtherText.TabSpacing = 15
        '
        'boxStatus
        '
        Me.boxStatus.BoxColor = System.Drawing.Color.Gainsboro
        Me.boxStatus.ContentBackColor = System.Drawing.Color.White
        Me.boxStatus.Controls.Add(Me.bblStatusText)
        Me.boxStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.boxStatus.Image = Nothing
        Me.boxStatus.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.boxStatus.Location = New System.Drawing.Point(5, 80)
        Me.boxStatus.Name = "boxStatus"
        Me.boxStatus.Prompt = "Prompt Text Here"
        Me.boxStatus.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.boxStatus.PromptForeColor = System.Drawing.Color.Black
        Me.boxStatus.ScaleImage = False
        Me.boxStatus.ShowImage = False
        Me.boxStatus.Size = New System.Drawing.Size(278, 70)
        Me.boxStatus.SubduedTitle = False
        Me.boxStatus.TabIndex = 1
        Me.boxStatus.Title = "Status: +0"
        Me.boxStatus.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.boxStatus.TitleForeColor = System.Drawing.Color.Black
        '
        'bblStatusText
        '
        Me.bblStatusText.AccessibleName = ""
        Me.bblStatusText.DrawLineRules = False
        Me.bblStatusText.DrawTextBounds = False
        Me.bblStatusText.Location = New System.Drawing.Point(9, 51)
        Me.bblStatusText.Name = "bblStatusText"
        Me.bblStatusText.ParagraphExtraSpace = 0
        Me.bblStatusText.ParagraphSpacingFactor = 1.5!
        Me.bblStatusText.Size = New System.Drawing.Size(260, 10)
        StringFormat2.Alignment = System.Drawing.StringAlignment.Near
        StringFormat2.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
            Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        StringFormat2.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat2.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat2.Trimming = System.Drawing.StringTrimming.None
        Me.bblStatusText.StringFormat = StringFormat2
        Me.bblStatusText.TabIndex = 0
        Me.bblStatusText.TabSpacing = 15
        '
        'boxAppearance
        '
        Me.boxAppearance.BoxColor = System.Drawing.Color.Gainsboro
        Me.boxAppearance.ContentBackColor = System.Drawing.Color.White
        Me.boxAppearance.Controls.Add(Me.bblAppearanceText)
        Me.boxAppearance.Dock = System.Windows.Forms.DockStyle.Top
        Me.boxAppearance.Image = Nothing
        Me.boxAppearance.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.boxAppearance.Location = New System.Drawing.Point(5, 5)
        Me.boxAppearance.Name = "boxAppearance"
        Me.boxAppearance.Prompt = "Prompt Text Here"
        Me.boxAppearance.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.boxAppearance.PromptForeColor = System.Drawing.Color.Black
        Me.boxAppearance.ScaleImage = False
        Me.boxAppearance.ShowImage = False
        Me.boxAppearance.Size = New System.Drawing.Size(278, 70)
        Me.boxAppearance.SubduedTitle = False
        Me.boxAppearance.TabIndex = 0
        Me.boxAppearance.Title = "Appearance: +2/+4"
        Me.boxAppearance.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.boxAppearance.TitleForeColor = System.Drawing.Color.Black
        '
        'bblAppearanceText
        '
        Me.bblAppearanceText.AccessibleName = ""
        Me.bblAppearanceText.DrawLineRules = False
        Me.bblAppearanceText.DrawTextBounds = False
        Me.bblAppearanceText.Location = New System.Drawing.Point(9, 51)
        Me.bblAppearanceText.Name = "bblAppearanceText"
        Me.bblAppearanceText.ParagraphExtraSpace = 0
        Me.bblAppearanceText.ParagraphSpacingFactor = 1.5!
        Me.bblAppearanceText.Size = New System.Drawing.Size(260, 10)
        StringFormat3.Alignment = System.Drawing.StringAlignment.Near
        StringFormat3.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
            Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        StringFormat3.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat3.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat3.Trimming = System.Drawing.StringTrimming.None
        Me.bblAppearanceText.StringFormat = StringFormat3
        Me.bblAppearanceText.TabIndex = 1
        Me.bblAppearanceText.TabSpacing = 15
        '
        'BoxReactions_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "BoxReactions_Plugin"
        Me.Size = New System.Drawing.Size(298, 482)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.boxOther.ResumeLayout(False)
        Me.boxStatus.ResumeLayout(False)
        Me.boxAppearance.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents boxAppearance As GCA5.MiserOptionsBlock
    Friend WithEvents bblAppearanceText As GCA5.MiserBBCodeLabel
    Friend WithEvents boxStatus As GCA5.MiserOptionsBlock
    Friend WithEvents bblStatusText As GCA5.MiserBBCodeLabel
    Friend WithEvents boxOther As GCA5.MiserOptionsBlock
    Friend WithEvents bblOtherText As GCA5.MiserBBCodeLabel
    Friend WithEvents lblSpacer1 As System.Windows.Forms.Label
    Friend WithEvents lblSpacer2 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BonusesByLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
