<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleCharacterBlock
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
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.pnlAttacks = New System.Windows.Forms.Panel()
        Me.AttacksBlock = New GCA5.PartyConsoleAttacksBlock()
        Me.pnlAttributes = New System.Windows.Forms.Panel()
        Me.AttributesBlock = New GCA5.PartyConsoleAttributesBlockHorizontal()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.lblName = New GCA5.MiserAutoHeightLabel()
        Me.Errors = New GCA5.usrErrorLister()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DuplicateThisCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenCardDesignerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BringToFrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlSurface.SuspendLayout()
        Me.pnlAttacks.SuspendLayout()
        Me.pnlAttributes.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.SystemColors.Info
        Me.pnlSurface.Controls.Add(Me.pnlContent)
        Me.pnlSurface.Controls.Add(Me.pnlAttacks)
        Me.pnlSurface.Controls.Add(Me.pnlAttributes)
        Me.pnlSurface.Controls.Add(Me.pnlHeader)
        Me.pnlSurface.Controls.Add(Me.Errors)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSurface.ForeColor = System.Drawing.SystemColors.InfoText
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSurface.Size = New System.Drawing.Size(744, 590)
        Me.pnlSurface.TabIndex = 0
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(5, 93)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(734, 319)
        Me.pnlContent.TabIndex = 2
        '
        'pnlAttacks
        '
        Me.pnlAttacks.AutoSize = True
        Me.pnlAttacks.BackColor = System.Drawing.SystemColors.Window
        Me.pnlAttacks.Controls.Add(Me.AttacksBlock)
        Me.pnlAttacks.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAttacks.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlAttacks.Location = New System.Drawing.Point(5, 412)
        Me.pnlAttacks.Name = "pnlAttacks"
        Me.pnlAttacks.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlAttacks.Size = New System.Drawing.Size(734, 127)
        Me.pnlAttacks.TabIndex = 9
        Me.pnlAttacks.Visible = False
        '
        'AttacksBlock
        '
        Me.AttacksBlock.BorderWidth = 3
        Me.AttacksBlock.Character = Nothing
        Me.AttacksBlock.DesiredSize = New System.Drawing.Size(728, 120)
        Me.AttacksBlock.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttacksBlock.ExtraBottomSpacing = 1
        Me.AttacksBlock.Location = New System.Drawing.Point(3, 3)
        Me.AttacksBlock.Name = "AttacksBlock"
        Me.AttacksBlock.ShadeAltLines = True
        Me.AttacksBlock.Size = New System.Drawing.Size(728, 121)
        Me.AttacksBlock.TabIndex = 0
        '
        'pnlAttributes
        '
        Me.pnlAttributes.AutoSize = True
        Me.pnlAttributes.BackColor = System.Drawing.SystemColors.Window
        Me.pnlAttributes.Controls.Add(Me.AttributesBlock)
        Me.pnlAttributes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAttributes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlAttributes.Location = New System.Drawing.Point(5, 30)
        Me.pnlAttributes.Name = "pnlAttributes"
        Me.pnlAttributes.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlAttributes.Size = New System.Drawing.Size(734, 63)
        Me.pnlAttributes.TabIndex = 5
        Me.pnlAttributes.Visible = False
        '
        'AttributesBlock
        '
        Me.AttributesBlock.BorderWidth = 3
        Me.AttributesBlock.ConsoleBlockData = Nothing
        Me.AttributesBlock.DesiredSize = New System.Drawing.Size(831, 57)
        Me.AttributesBlock.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttributesBlock.ExtraBottomSpacing = 1
        Me.AttributesBlock.Location = New System.Drawing.Point(3, 3)
        Me.AttributesBlock.Name = "AttributesBlock"
        Me.AttributesBlock.ShadeAltLines = True
        Me.AttributesBlock.Size = New System.Drawing.Size(831, 57)
        Me.AttributesBlock.TabIndex = 0
        Me.AttributesBlock.Title = "Attributes"
        '
        'pnlHeader
        '
        Me.pnlHeader.AutoSize = True
        Me.pnlHeader.BackColor = System.Drawing.SystemColors.Info
        Me.pnlHeader.Controls.Add(Me.btnDone)
        Me.pnlHeader.Controls.Add(Me.btnDelete)
        Me.pnlHeader.Controls.Add(Me.btnOptions)
        Me.pnlHeader.Controls.Add(Me.lblName)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.ForeColor = System.Drawing.SystemColors.InfoText
        Me.pnlHeader.Location = New System.Drawing.Point(5, 5)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlHeader.Size = New System.Drawing.Size(734, 25)
        Me.pnlHeader.TabIndex = 3
        '
        'btnDone
        '
        Me.btnDone.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDone.FlatAppearance.BorderSize = 0
        Me.btnDone.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDone.Image = My.Resources.Resources.alpha_16_tick
        Me.btnDone.Location = New System.Drawing.Point(645, 3)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(67, 19)
        Me.btnDone.TabIndex = 14
        Me.btnDone.Text = "Done"
        Me.btnDone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDelete.Location = New System.Drawing.Point(3, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(19, 19)
        Me.btnDelete.TabIndex = 13
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        Me.btnOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Image = My.Resources.Resources.list_16a_gear
        Me.btnOptions.Location = New System.Drawing.Point(712, 3)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(19, 19)
        Me.btnOptions.TabIndex = 11
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.Location = New System.Drawing.Point(28, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(611, 13)
        Me.lblName.TabIndex = 12
        Me.lblName.Text = "Character Name Here"
        '
        'Errors
        '
        Me.Errors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Errors.Location = New System.Drawing.Point(5, 539)
        Me.Errors.Name = "Errors"
        Me.Errors.Size = New System.Drawing.Size(734, 46)
        Me.Errors.TabIndex = 4
        Me.Errors.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DuplicateThisCardToolStripMenuItem, Me.OpenCardDesignerToolStripMenuItem, Me.ToolStripSeparator1, Me.BringToFrontToolStripMenuItem, Me.SendToBackToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(189, 130)
        '
        'DuplicateThisCardToolStripMenuItem
        '
        Me.DuplicateThisCardToolStripMenuItem.Image = My.Resources.Resources.alpha_24_notes_show_all
        Me.DuplicateThisCardToolStripMenuItem.Name = "DuplicateThisCardToolStripMenuItem"
        Me.DuplicateThisCardToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.DuplicateThisCardToolStripMenuItem.Text = "Duplicate This Card"
        '
        'OpenCardDesignerToolStripMenuItem
        '
        Me.OpenCardDesignerToolStripMenuItem.Image = My.Resources.Resources.alpha_24_design
        Me.OpenCardDesignerToolStripMenuItem.Name = "OpenCardDesignerToolStripMenuItem"
        Me.OpenCardDesignerToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.OpenCardDesignerToolStripMenuItem.Text = "Open Card Designer"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        'BringToFrontToolStripMenuItem
        '
        Me.BringToFrontToolStripMenuItem.Name = "BringToFrontToolStripMenuItem"
        Me.BringToFrontToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.BringToFrontToolStripMenuItem.Text = "Send to Front"
        '
        'SendToBackToolStripMenuItem
        '
        Me.SendToBackToolStripMenuItem.Name = "SendToBackToolStripMenuItem"
        Me.SendToBackToolStripMenuItem.Size = New System.Drawing.Size(188, 30)
        Me.SendToBackToolStripMenuItem.Text = "Send to Back"
        '
        'PartyConsoleCharacterBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleCharacterBlock"
        Me.Size = New System.Drawing.Size(744, 590)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.pnlAttacks.ResumeLayout(False)
        Me.pnlAttributes.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents lblName As MiserAutoHeightLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Errors As usrErrorLister
    Friend WithEvents DuplicateThisCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenCardDesignerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents pnlAttributes As System.Windows.Forms.Panel
    Friend WithEvents AttributesBlock As PartyConsoleAttributesBlockHorizontal
    Friend WithEvents pnlAttacks As System.Windows.Forms.Panel
    Friend WithEvents AttacksBlock As PartyConsoleAttacksBlock
    Friend WithEvents SendToBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringToFrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnDone As System.Windows.Forms.Button

End Class
