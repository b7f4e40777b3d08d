<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColors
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColors))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.PropertyGrid = New System.Windows.Forms.PropertyGrid()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.toolbitDefaults = New System.Windows.Forms.ToolStripButton()
        Me.toolbitDarks = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitImport = New System.Windows.Forms.ToolStripButton()
        Me.toolbitExport = New System.Windows.Forms.ToolStripButton()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.lblInfo = New GCA5.MiserAutoHeightLabel()
        Me.blockExplainer = New GCA5.MiserOptionsBlock()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkExplainer = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(497, 526)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(416, 526)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'PropertyGrid
        '
        Me.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.Size = New System.Drawing.Size(297, 424)
        Me.PropertyGrid.TabIndex = 7
        '
        'lstBox
        '
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.FormattingEnabled = True
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(0, 110)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(259, 314)
        Me.lstBox.TabIndex = 10
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 84)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlButtons)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PropertyGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(560, 424)
        Me.SplitContainer1.SplitterDistance = 259
        Me.SplitContainer1.TabIndex = 11
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.Label1)
        Me.pnlButtons.Controls.Add(Me.lblInfo)
        Me.pnlButtons.Controls.Add(Me.txtName)
        Me.pnlButtons.Controls.Add(Me.ToolStrip1)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(259, 110)
        Me.pnlButtons.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(44, 34)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(212, 20)
        Me.txtName.TabIndex = 39
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Window
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitDefaults, Me.toolbitDarks, Me.ToolStripSeparator1, Me.toolbitImport, Me.toolbitExport})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(259, 31)
        Me.ToolStrip1.TabIndex = 38
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'toolbitDefaults
        '
        Me.toolbitDefaults.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitDefaults.Image = My.Resources.Resources.alpha_24_flow_left_to_right_breaks
        Me.toolbitDefaults.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitDefaults.Name = "toolbitDefaults"
        Me.toolbitDefaults.Size = New System.Drawing.Size(28, 28)
        Me.toolbitDefaults.Text = "Set to Defaults"
        '
        'toolbitDarks
        '
        Me.toolbitDarks.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitDarks.Image = My.Resources.Resources.alpha_24_flow_left_to_right_breaks_disabled
        Me.toolbitDarks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitDarks.Name = "toolbitDarks"
        Me.toolbitDarks.Size = New System.Drawing.Size(28, 28)
        Me.toolbitDarks.Text = "Set to Darks"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitImport
        '
        Me.toolbitImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitImport.Image = My.Resources.Resources.toolbit_24_import_settings
        Me.toolbitImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitImport.Name = "toolbitImport"
        Me.toolbitImport.Size = New System.Drawing.Size(28, 28)
        Me.toolbitImport.Text = "Import..."
        '
        'toolbitExport
        '
        Me.toolbitExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitExport.Image = My.Resources.Resources.toolbit_24_export_settings
        Me.toolbitExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitExport.Name = "toolbitExport"
        Me.toolbitExport.Size = New System.Drawing.Size(28, 28)
        Me.toolbitExport.Text = "Export..."
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.SplitContainer1)
        Me.pnlContent.Controls.Add(Me.blockExplainer)
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(12, 12)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(560, 508)
        Me.pnlContent.TabIndex = 12
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblInfo.Location = New System.Drawing.Point(6, 60)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(250, 51)
        Me.lblInfo.TabIndex = 40
        Me.lblInfo.Text = "The profile name is used when exporting color settings so that you can choose the" & _
    " right one when importing again. Do not use colons in the name."
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label3)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Image = Nothing
        Me.blockExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainer.Location = New System.Drawing.Point(0, 0)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.ScaleImage = False
        Me.blockExplainer.ShowImage = False
        Me.blockExplainer.Size = New System.Drawing.Size(560, 84)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 46
        Me.blockExplainer.Title = "Using This Window"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label3.Location = New System.Drawing.Point(9, 20)
        Me.Label3.MaximumSize = New System.Drawing.Size(542, 0)
        Me.Label3.MinimumSize = New System.Drawing.Size(542, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label3.Size = New System.Drawing.Size(542, 32)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Changes you make here are live in GCA so that you can see how the changes affect " & _
    "the user interface elements. However, the changes in the property grid do not al" & _
    "ways propagate immediately"
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 55)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'frmColors
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 561)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmColors"
        Me.Text = "System Colors"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents blockExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolbitDefaults As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitDarks As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbitImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblInfo As GCA5.MiserAutoHeightLabel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
End Class
