<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderLayers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderLayers))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.grpManage = New System.Windows.Forms.GroupBox()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.toolbar = New System.Windows.Forms.ToolStrip()
        Me.toolbitLayer = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitRigid = New System.Windows.Forms.ToolStripButton()
        Me.toolbitFlexible = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkUserOrderedLayers = New System.Windows.Forms.CheckBox()
        Me.blockExplainer = New GCA5.MiserOptionsBlock
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.MiserWarningLabel5 = New GCA5.MiserWarningLabel
        Me.MiserWarningLabel4 = New GCA5.MiserWarningLabel
        Me.chkExplainer = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.grpManage.SuspendLayout()
        Me.toolbar.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(398, 467)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(317, 467)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.pnlContent)
        Me.Panel1.Controls.Add(Me.blockExplainer)
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(461, 449)
        Me.Panel1.TabIndex = 7
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.grpManage)
        Me.pnlContent.Controls.Add(Me.pnlInfo)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 181)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlContent.Size = New System.Drawing.Size(461, 268)
        Me.pnlContent.TabIndex = 14
        '
        'grpManage
        '
        Me.grpManage.Controls.Add(Me.btnMoveDown)
        Me.grpManage.Controls.Add(Me.btnMoveUp)
        Me.grpManage.Controls.Add(Me.toolbar)
        Me.grpManage.Controls.Add(Me.Label2)
        Me.grpManage.Controls.Add(Me.Label1)
        Me.grpManage.Controls.Add(Me.lstBox)
        Me.grpManage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpManage.Location = New System.Drawing.Point(3, 74)
        Me.grpManage.Name = "grpManage"
        Me.grpManage.Size = New System.Drawing.Size(455, 191)
        Me.grpManage.TabIndex = 14
        Me.grpManage.TabStop = False
        Me.grpManage.Text = "Manage Layers"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.ImageKey = "triangle_down_16x16_pink.bmp"
        Me.btnMoveDown.ImageList = Me.ImageList1
        Me.btnMoveDown.Location = New System.Drawing.Point(427, 99)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(22, 23)
        Me.btnMoveDown.TabIndex = 16
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "triangle_up_16x16_pink.bmp")
        Me.ImageList1.Images.SetKeyName(1, "triangle_down_16x16_pink.bmp")
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.ImageKey = "triangle_up_16x16_pink.bmp"
        Me.btnMoveUp.ImageList = Me.ImageList1
        Me.btnMoveUp.Location = New System.Drawing.Point(427, 71)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(22, 23)
        Me.btnMoveUp.TabIndex = 15
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'toolbar
        '
        Me.toolbar.Enabled = False
        Me.toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolbar.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitLayer, Me.ToolStripSeparator1, Me.toolbitRigid, Me.toolbitFlexible})
        Me.toolbar.Location = New System.Drawing.Point(3, 16)
        Me.toolbar.Name = "toolbar"
        Me.toolbar.Size = New System.Drawing.Size(449, 31)
        Me.toolbar.TabIndex = 14
        Me.toolbar.Text = "ToolStrip1"
        '
        'toolbitLayer
        '
        Me.toolbitLayer.Image = My.Resources.Resources.alpha_24_layers
        Me.toolbitLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitLayer.Name = "toolbitLayer"
        Me.toolbitLayer.Size = New System.Drawing.Size(115, 28)
        Me.toolbitLayer.Text = "Count As Layer"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitRigid
        '
        Me.toolbitRigid.Image = My.Resources.Resources.alpha_24_layer_rigid
        Me.toolbitRigid.Name = "toolbitRigid"
        Me.toolbitRigid.Size = New System.Drawing.Size(73, 28)
        Me.toolbitRigid.Text = "Is Rigid"
        '
        'toolbitFlexible
        '
        Me.toolbitFlexible.Image = My.Resources.Resources.alpha_24_layer_flexible
        Me.toolbitFlexible.Name = "toolbitFlexible"
        Me.toolbitFlexible.Size = New System.Drawing.Size(85, 28)
        Me.toolbitFlexible.Text = "Is Flexible"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(3, 167)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(446, 21)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Outermost layer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(443, 21)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Innermost Layer"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstBox
        '
        Me.lstBox.AllowDrop = True
        Me.lstBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstBox.FormattingEnabled = True
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(6, 71)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(415, 93)
        Me.lstBox.TabIndex = 8
        '
        'pnlInfo
        '
        Me.pnlInfo.Controls.Add(Me.Label3)
        Me.pnlInfo.Controls.Add(Me.chkUserOrderedLayers)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInfo.Location = New System.Drawing.Point(3, 3)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlInfo.Size = New System.Drawing.Size(455, 71)
        Me.pnlInfo.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.SystemColors.Info
        Me.Label3.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(3)
        Me.Label3.Size = New System.Drawing.Size(449, 35)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "If you manage layers yourself, GCA will no longer combine the values of the vario" & _
            "us armor items and types to get the simplest possible display."
        '
        'chkUserOrderedLayers
        '
        Me.chkUserOrderedLayers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUserOrderedLayers.Location = New System.Drawing.Point(6, 44)
        Me.chkUserOrderedLayers.Name = "chkUserOrderedLayers"
        Me.chkUserOrderedLayers.Size = New System.Drawing.Size(314, 21)
        Me.chkUserOrderedLayers.TabIndex = 10
        Me.chkUserOrderedLayers.Text = "You must check this box to manage layers yourself."
        Me.chkUserOrderedLayers.UseVisualStyleBackColor = False
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label4)
        Me.blockExplainer.Controls.Add(Me.Label5)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel5)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel4)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Location = New System.Drawing.Point(0, 0)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Size = New System.Drawing.Size(461, 181)
        Me.blockExplainer.TabIndex = 44
        Me.blockExplainer.Title = "Using This Dialog"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label4.Location = New System.Drawing.Point(9, 22)
        Me.Label4.MaximumSize = New System.Drawing.Size(443, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(443, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(443, 32)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Order the items from top to bottom to represent layers of protection, from innerm" & _
            "ost at the top, to outermost at the bottom."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label5.Location = New System.Drawing.Point(9, 54)
        Me.Label5.MaximumSize = New System.Drawing.Size(443, 0)
        Me.Label5.MinimumSize = New System.Drawing.Size(443, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label5.Size = New System.Drawing.Size(443, 19)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "For purposes of counting armor layers:"
        '
        'MiserWarningLabel5
        '
        Me.MiserWarningLabel5.Image = My.Resources.Resources.alpha_16_pin_blue
        Me.MiserWarningLabel5.Location = New System.Drawing.Point(9, 76)
        Me.MiserWarningLabel5.Name = "MiserWarningLabel5"
        Me.MiserWarningLabel5.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserWarningLabel5.Size = New System.Drawing.Size(443, 32)
        Me.MiserWarningLabel5.TabIndex = 11
        Me.MiserWarningLabel5.Text = "Non-equipment traits are not counted as layers by default, but may be set to coun" & _
            "t as layers as needed, and if so must be either Rigid or Flexible."
        '
        'MiserWarningLabel4
        '
        Me.MiserWarningLabel4.Image = My.Resources.Resources.alpha_16_pin_blue
        Me.MiserWarningLabel4.Location = New System.Drawing.Point(9, 114)
        Me.MiserWarningLabel4.Name = "MiserWarningLabel4"
        Me.MiserWarningLabel4.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserWarningLabel4.Size = New System.Drawing.Size(443, 32)
        Me.MiserWarningLabel4.TabIndex = 12
        Me.MiserWarningLabel4.Text = "Equipment items always count as layers, and may be either Rigid or Flexible, but " & _
            "you may not change that here."
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 152)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'frmOrderLayers
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(485, 502)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 500)
        Me.Name = "frmOrderLayers"
        Me.Text = "Armor Layers Manager"
        Me.Panel1.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.grpManage.ResumeLayout(False)
        Me.grpManage.PerformLayout()
        Me.toolbar.ResumeLayout(False)
        Me.toolbar.PerformLayout()
        Me.pnlInfo.ResumeLayout(False)
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents chkUserOrderedLayers As System.Windows.Forms.CheckBox
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpManage As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents toolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents toolbitLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitRigid As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitFlexible As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents blockExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents MiserWarningLabel5 As GCA5.MiserWarningLabel
    Friend WithEvents MiserWarningLabel4 As GCA5.MiserWarningLabel
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox
End Class
