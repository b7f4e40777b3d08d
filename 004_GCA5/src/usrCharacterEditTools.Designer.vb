<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrCharacterEditTools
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
        Me.pnlCharTools = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.toolbitButtons = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitBO5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolbitShowModsText = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnDecrement = New System.Windows.Forms.Button()
        Me.btnIncrement = New System.Windows.Forms.Button()
        Me.btnModifiers = New System.Windows.Forms.Button()
        Me.pnlCharTools.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCharTools
        '
        Me.pnlCharTools.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlCharTools.ContextMenuStrip = Me.ContextMenuStrip1
        Me.pnlCharTools.Controls.Add(Me.btnEdit)
        Me.pnlCharTools.Controls.Add(Me.btnDecrement)
        Me.pnlCharTools.Controls.Add(Me.btnIncrement)
        Me.pnlCharTools.Controls.Add(Me.btnModifiers)
        Me.pnlCharTools.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCharTools.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharTools.Name = "pnlCharTools"
        Me.pnlCharTools.Size = New System.Drawing.Size(367, 26)
        Me.pnlCharTools.TabIndex = 60
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitButtons, Me.toolbitShowModsText})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(220, 48)
        '
        'toolbitButtons
        '
        Me.toolbitButtons.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitBO4, Me.toolbitBO6, Me.toolbitBO0, Me.toolbitBO1, Me.toolbitBO2, Me.toolbitBO3, Me.toolbitBO7, Me.toolbitBO5})
        Me.toolbitButtons.Name = "toolbitButtons"
        Me.toolbitButtons.Size = New System.Drawing.Size(219, 22)
        Me.toolbitButtons.Text = "Button Order"
        '
        'toolbitBO4
        '
        Me.toolbitBO4.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO4.Name = "toolbitBO4"
        Me.toolbitBO4.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO4.Text = "Dec Edit Inc Mods"
        '
        'toolbitBO6
        '
        Me.toolbitBO6.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO6.Name = "toolbitBO6"
        Me.toolbitBO6.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO6.Text = "Dec Inc Edit Mods"
        '
        'toolbitBO0
        '
        Me.toolbitBO0.Image = Global.GCA5.My.Resources.Resources.alpha_24_tick
        Me.toolbitBO0.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO0.Name = "toolbitBO0"
        Me.toolbitBO0.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO0.Text = "Edit Dec Inc Mods"
        '
        'toolbitBO1
        '
        Me.toolbitBO1.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO1.Name = "toolbitBO1"
        Me.toolbitBO1.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO1.Text = "Edit Inc Dec Mods"
        '
        'toolbitBO2
        '
        Me.toolbitBO2.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO2.Name = "toolbitBO2"
        Me.toolbitBO2.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO2.Text = "Edit Mods Dec Inc"
        '
        'toolbitBO3
        '
        Me.toolbitBO3.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO3.Name = "toolbitBO3"
        Me.toolbitBO3.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO3.Text = "Edit Mods Inc Dec"
        '
        'toolbitBO7
        '
        Me.toolbitBO7.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO7.Name = "toolbitBO7"
        Me.toolbitBO7.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO7.Text = "Inc Dec Edit Mods"
        '
        'toolbitBO5
        '
        Me.toolbitBO5.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitBO5.Name = "toolbitBO5"
        Me.toolbitBO5.Size = New System.Drawing.Size(169, 22)
        Me.toolbitBO5.Text = "Inc Edit Dec Mods"
        '
        'toolbitShowModsText
        '
        Me.toolbitShowModsText.Image = Global.GCA5.My.Resources.Resources.alpha_24_tick
        Me.toolbitShowModsText.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.toolbitShowModsText.Name = "toolbitShowModsText"
        Me.toolbitShowModsText.Size = New System.Drawing.Size(219, 22)
        Me.toolbitShowModsText.Text = "Show Modifiers Button Text"
        '
        'btnEdit
        '
        Me.btnEdit.AccessibleName = "Edit"
        Me.btnEdit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnEdit.Image = Global.GCA5.My.Resources.Resources.alpha_16_edit
        Me.btnEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEdit.Location = New System.Drawing.Point(233, 0)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(59, 26)
        Me.btnEdit.TabIndex = 0
        Me.btnEdit.Text = "Edit..."
        Me.btnEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnDecrement
        '
        Me.btnDecrement.AccessibleName = "Decrease Value"
        Me.btnDecrement.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDecrement.Image = Global.GCA5.My.Resources.Resources.alpha_16_minus
        Me.btnDecrement.Location = New System.Drawing.Point(292, 0)
        Me.btnDecrement.Name = "btnDecrement"
        Me.btnDecrement.Size = New System.Drawing.Size(25, 26)
        Me.btnDecrement.TabIndex = 1
        Me.btnDecrement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDecrement.UseVisualStyleBackColor = True
        '
        'btnIncrement
        '
        Me.btnIncrement.AccessibleName = "Increase Value"
        Me.btnIncrement.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnIncrement.Image = Global.GCA5.My.Resources.Resources.alpha_16_plus
        Me.btnIncrement.Location = New System.Drawing.Point(317, 0)
        Me.btnIncrement.Name = "btnIncrement"
        Me.btnIncrement.Size = New System.Drawing.Size(25, 26)
        Me.btnIncrement.TabIndex = 2
        Me.btnIncrement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnIncrement.UseVisualStyleBackColor = True
        '
        'btnModifiers
        '
        Me.btnModifiers.AccessibleName = "Modifiers"
        Me.btnModifiers.AutoSize = True
        Me.btnModifiers.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnModifiers.Image = Global.GCA5.My.Resources.Resources.alpha_16_tools
        Me.btnModifiers.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnModifiers.Location = New System.Drawing.Point(342, 0)
        Me.btnModifiers.Name = "btnModifiers"
        Me.btnModifiers.Size = New System.Drawing.Size(25, 26)
        Me.btnModifiers.TabIndex = 3
        Me.btnModifiers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnModifiers.UseVisualStyleBackColor = True
        '
        'usrCharacterEditTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.pnlCharTools)
        Me.Name = "usrCharacterEditTools"
        Me.Size = New System.Drawing.Size(367, 47)
        Me.pnlCharTools.ResumeLayout(false)
        Me.pnlCharTools.PerformLayout
        Me.ContextMenuStrip1.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents pnlCharTools As System.Windows.Forms.Panel
    Friend WithEvents btnDecrement As System.Windows.Forms.Button
    Friend WithEvents btnIncrement As System.Windows.Forms.Button
    Friend WithEvents btnModifiers As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents toolbitButtons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitBO7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitShowModsText As System.Windows.Forms.ToolStripMenuItem

End Class
