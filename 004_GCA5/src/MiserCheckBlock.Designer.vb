<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiserCheckBlock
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
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblUsed = New System.Windows.Forms.Label()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.txtUsed = New System.Windows.Forms.TextBox()
        Me.lblCheckBoxes = New System.Windows.Forms.Label()
        Me.pnlUses = New System.Windows.Forms.Panel()
        Me.lblTicker = New System.Windows.Forms.Label()
        Me.pnlTopBlock = New System.Windows.Forms.Panel()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCaption = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextBoxes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTicker = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlUses.SuspendLayout()
        Me.pnlTopBlock.SuspendLayout()
        Me.mnuPopUp.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(3, 0)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(31, 23)
        Me.lblMax.TabIndex = 1
        Me.lblMax.Text = "Uses"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUsed
        '
        Me.lblUsed.Location = New System.Drawing.Point(75, 0)
        Me.lblUsed.Name = "lblUsed"
        Me.lblUsed.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblUsed.Size = New System.Drawing.Size(35, 23)
        Me.lblUsed.TabIndex = 2
        Me.lblUsed.Text = "Used"
        Me.lblUsed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMax
        '
        Me.txtMax.Enabled = False
        Me.txtMax.Location = New System.Drawing.Point(40, 3)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(31, 20)
        Me.txtMax.TabIndex = 3
        Me.txtMax.Text = "00"
        '
        'txtUsed
        '
        Me.txtUsed.Enabled = False
        Me.txtUsed.Location = New System.Drawing.Point(116, 3)
        Me.txtUsed.Name = "txtUsed"
        Me.txtUsed.Size = New System.Drawing.Size(31, 20)
        Me.txtUsed.TabIndex = 4
        Me.txtUsed.Text = "00"
        '
        'lblCheckBoxes
        '
        Me.lblCheckBoxes.BackColor = System.Drawing.SystemColors.Info
        Me.lblCheckBoxes.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCheckBoxes.Location = New System.Drawing.Point(0, 52)
        Me.lblCheckBoxes.Name = "lblCheckBoxes"
        Me.lblCheckBoxes.Size = New System.Drawing.Size(150, 44)
        Me.lblCheckBoxes.TabIndex = 5
        Me.lblCheckBoxes.Text = "CheckBoxes"
        '
        'pnlUses
        '
        Me.pnlUses.Controls.Add(Me.txtUsed)
        Me.pnlUses.Controls.Add(Me.lblUsed)
        Me.pnlUses.Controls.Add(Me.txtMax)
        Me.pnlUses.Controls.Add(Me.lblMax)
        Me.pnlUses.Location = New System.Drawing.Point(3, 29)
        Me.pnlUses.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlUses.Name = "pnlUses"
        Me.pnlUses.Size = New System.Drawing.Size(150, 25)
        Me.pnlUses.TabIndex = 6
        '
        'lblTicker
        '
        Me.lblTicker.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblTicker.Location = New System.Drawing.Point(0, 136)
        Me.lblTicker.Name = "lblTicker"
        Me.lblTicker.Padding = New System.Windows.Forms.Padding(3)
        Me.lblTicker.Size = New System.Drawing.Size(150, 20)
        Me.lblTicker.TabIndex = 7
        Me.lblTicker.Text = "Last change will be shown here."
        '
        'pnlTopBlock
        '
        Me.pnlTopBlock.Controls.Add(Me.pnlUses)
        Me.pnlTopBlock.Controls.Add(Me.lblCaption)
        Me.pnlTopBlock.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopBlock.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopBlock.Name = "pnlTopBlock"
        Me.pnlTopBlock.Size = New System.Drawing.Size(150, 52)
        Me.pnlTopBlock.TabIndex = 8
        '
        'lblCaption
        '
        Me.lblCaption.Location = New System.Drawing.Point(0, 6)
        Me.lblCaption.Margin = New System.Windows.Forms.Padding(3)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblCaption.Size = New System.Drawing.Size(150, 23)
        Me.lblCaption.TabIndex = 1
        Me.lblCaption.Text = "Available Uses"
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuPopUp
        '
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCaption, Me.mnuTextBoxes, Me.mnuTicker, Me.ToolStripSeparator1, Me.mnuSettings})
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(162, 120)
        '
        'mnuCaption
        '
        Me.mnuCaption.Name = "mnuCaption"
        Me.mnuCaption.Size = New System.Drawing.Size(161, 22)
        Me.mnuCaption.Text = "Show Ca&ption"
        '
        'mnuTextBoxes
        '
        Me.mnuTextBoxes.Name = "mnuTextBoxes"
        Me.mnuTextBoxes.Size = New System.Drawing.Size(161, 22)
        Me.mnuTextBoxes.Text = "Show &Text Boxes"
        '
        'mnuTicker
        '
        Me.mnuTicker.Name = "mnuTicker"
        Me.mnuTicker.Size = New System.Drawing.Size(161, 22)
        Me.mnuTicker.Text = "Show Tic&ker"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(158, 6)
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(161, 22)
        Me.mnuSettings.Text = "&Settings..."
        '
        'MiserCheckBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Controls.Add(Me.lblTicker)
        Me.Controls.Add(Me.lblCheckBoxes)
        Me.Controls.Add(Me.pnlTopBlock)
        Me.Name = "MiserCheckBlock"
        Me.Size = New System.Drawing.Size(150, 156)
        Me.pnlUses.ResumeLayout(False)
        Me.pnlUses.PerformLayout()
        Me.pnlTopBlock.ResumeLayout(False)
        Me.mnuPopUp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblUsed As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtUsed As System.Windows.Forms.TextBox
    Friend WithEvents lblCheckBoxes As System.Windows.Forms.Label
    Friend WithEvents pnlUses As System.Windows.Forms.Panel
    Friend WithEvents lblTicker As System.Windows.Forms.Label
    Friend WithEvents pnlTopBlock As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCaption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTextBoxes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTicker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem

End Class
