<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseMulti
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChooseMulti))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlCost = New System.Windows.Forms.Panel()
        Me.lblCostsOK = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblWantCost = New System.Windows.Forms.Label()
        Me.lblHaveCost = New System.Windows.Forms.Label()
        Me.pnlNumber = New System.Windows.Forms.Panel()
        Me.lblItemsOK = New System.Windows.Forms.Label()
        Me.lblWantNumber = New System.Windows.Forms.Label()
        Me.lblHaveNumber = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlRequirements = New System.Windows.Forms.Panel()
        Me.lstChoicesNew = New GCA5.MiserCheckedListbox()
        Me.lblHintNew = New GCA5.MiserAutoHeightLabel()
        Me.lblTextNew = New GCA5.MiserAutoHeightLabel()
        Me.pnlCost.SuspendLayout()
        Me.pnlNumber.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlRequirements.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(305, 295)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 36
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(224, 295)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 35
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlCost
        '
        Me.pnlCost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCost.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlCost.BackColor = System.Drawing.SystemColors.Info
        Me.pnlCost.Controls.Add(Me.lblCostsOK)
        Me.pnlCost.Controls.Add(Me.lblWantCost)
        Me.pnlCost.Controls.Add(Me.lblHaveCost)
        Me.pnlCost.Location = New System.Drawing.Point(3, 26)
        Me.pnlCost.Name = "pnlCost"
        Me.pnlCost.Size = New System.Drawing.Size(356, 18)
        Me.pnlCost.TabIndex = 52
        '
        'lblCostsOK
        '
        Me.lblCostsOK.ImageIndex = 1
        Me.lblCostsOK.ImageList = Me.ImageList1
        Me.lblCostsOK.Location = New System.Drawing.Point(0, 2)
        Me.lblCostsOK.Name = "lblCostsOK"
        Me.lblCostsOK.Size = New System.Drawing.Size(24, 13)
        Me.lblCostsOK.TabIndex = 46
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "Tick.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Stop-3.bmp")
        Me.ImageList1.Images.SetKeyName(2, "Tools.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Edit.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Plus.bmp")
        Me.ImageList1.Images.SetKeyName(5, "Minus.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Delete.bmp")
        '
        'lblWantCost
        '
        Me.lblWantCost.AutoSize = True
        Me.lblWantCost.Location = New System.Drawing.Point(125, 1)
        Me.lblWantCost.Name = "lblWantCost"
        Me.lblWantCost.Size = New System.Drawing.Size(88, 13)
        Me.lblWantCost.TabIndex = 44
        Me.lblWantCost.Text = "Want: at least 50"
        '
        'lblHaveCost
        '
        Me.lblHaveCost.AutoSize = True
        Me.lblHaveCost.Location = New System.Drawing.Point(30, 1)
        Me.lblHaveCost.Name = "lblHaveCost"
        Me.lblHaveCost.Size = New System.Drawing.Size(89, 13)
        Me.lblHaveCost.TabIndex = 43
        Me.lblHaveCost.Text = "Costs: Have: 000"
        '
        'pnlNumber
        '
        Me.pnlNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNumber.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlNumber.BackColor = System.Drawing.SystemColors.Info
        Me.pnlNumber.Controls.Add(Me.lblItemsOK)
        Me.pnlNumber.Controls.Add(Me.lblWantNumber)
        Me.pnlNumber.Controls.Add(Me.lblHaveNumber)
        Me.pnlNumber.Location = New System.Drawing.Point(3, 6)
        Me.pnlNumber.Name = "pnlNumber"
        Me.pnlNumber.Size = New System.Drawing.Size(356, 18)
        Me.pnlNumber.TabIndex = 51
        '
        'lblItemsOK
        '
        Me.lblItemsOK.ImageIndex = 0
        Me.lblItemsOK.ImageList = Me.ImageList1
        Me.lblItemsOK.Location = New System.Drawing.Point(0, 1)
        Me.lblItemsOK.Name = "lblItemsOK"
        Me.lblItemsOK.Size = New System.Drawing.Size(24, 13)
        Me.lblItemsOK.TabIndex = 45
        '
        'lblWantNumber
        '
        Me.lblWantNumber.AutoSize = True
        Me.lblWantNumber.Location = New System.Drawing.Point(125, 1)
        Me.lblWantNumber.Name = "lblWantNumber"
        Me.lblWantNumber.Size = New System.Drawing.Size(88, 13)
        Me.lblWantNumber.TabIndex = 44
        Me.lblWantNumber.Text = "Want: at least 50"
        '
        'lblHaveNumber
        '
        Me.lblHaveNumber.AutoSize = True
        Me.lblHaveNumber.Location = New System.Drawing.Point(30, 1)
        Me.lblHaveNumber.Name = "lblHaveNumber"
        Me.lblHaveNumber.Size = New System.Drawing.Size(88, 13)
        Me.lblHaveNumber.TabIndex = 43
        Me.lblHaveNumber.Text = "Items: Have: 000"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.Panel2.Controls.Add(Me.lstChoicesNew)
        Me.Panel2.Controls.Add(Me.lblHintNew)
        Me.Panel2.Controls.Add(Me.lblTextNew)
        Me.Panel2.Controls.Add(Me.pnlRequirements)
        Me.Panel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel2.Location = New System.Drawing.Point(12, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.Size = New System.Drawing.Size(368, 277)
        Me.Panel2.TabIndex = 50
        '
        'pnlRequirements
        '
        Me.pnlRequirements.Controls.Add(Me.pnlNumber)
        Me.pnlRequirements.Controls.Add(Me.pnlCost)
        Me.pnlRequirements.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlRequirements.Location = New System.Drawing.Point(3, 225)
        Me.pnlRequirements.Name = "pnlRequirements"
        Me.pnlRequirements.Size = New System.Drawing.Size(362, 49)
        Me.pnlRequirements.TabIndex = 3
        '
        'lstChoicesNew
        '
        Me.lstChoicesNew.AllowSingleClickChecking = True
        Me.lstChoicesNew.AltRowColor = System.Drawing.SystemColors.ControlLight
        Me.lstChoicesNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstChoicesNew.FixHeightToContents = False
        Me.lstChoicesNew.ItemHeight = 16
        Me.lstChoicesNew.Items = Nothing
        Me.lstChoicesNew.Location = New System.Drawing.Point(3, 22)
        Me.lstChoicesNew.Name = "lstChoicesNew"
        Me.lstChoicesNew.Size = New System.Drawing.Size(362, 184)
        Me.lstChoicesNew.TabIndex = 1
        Me.lstChoicesNew.UseRoundBoxes = False
        '
        'lblHintNew
        '
        Me.lblHintNew.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblHintNew.Location = New System.Drawing.Point(3, 206)
        Me.lblHintNew.Name = "lblHintNew"
        Me.lblHintNew.Padding = New System.Windows.Forms.Padding(3)
        Me.lblHintNew.Size = New System.Drawing.Size(362, 19)
        Me.lblHintNew.TabIndex = 2
        Me.lblHintNew.Text = "Check the boxes to select items."
        '
        'lblTextNew
        '
        Me.lblTextNew.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTextNew.Location = New System.Drawing.Point(3, 3)
        Me.lblTextNew.Name = "lblTextNew"
        Me.lblTextNew.Padding = New System.Windows.Forms.Padding(3)
        Me.lblTextNew.Size = New System.Drawing.Size(362, 19)
        Me.lblTextNew.TabIndex = 0
        Me.lblTextNew.Text = "Please select items below as indicated at the bottom of the window."
        '
        'frmChooseMulti
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(392, 330)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 300)
        Me.Name = "frmChooseMulti"
        Me.Text = "Choose Items"
        Me.pnlCost.ResumeLayout(False)
        Me.pnlCost.PerformLayout()
        Me.pnlNumber.ResumeLayout(False)
        Me.pnlNumber.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.pnlRequirements.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlNumber As System.Windows.Forms.Panel
    Friend WithEvents lblItemsOK As System.Windows.Forms.Label
    Friend WithEvents lblWantNumber As System.Windows.Forms.Label
    Friend WithEvents lblHaveNumber As System.Windows.Forms.Label
    Friend WithEvents pnlCost As System.Windows.Forms.Panel
    Friend WithEvents lblCostsOK As System.Windows.Forms.Label
    Friend WithEvents lblWantCost As System.Windows.Forms.Label
    Friend WithEvents lblHaveCost As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblTextNew As GCA5.MiserAutoHeightLabel
    Friend WithEvents lstChoicesNew As GCA5.MiserCheckedListbox
    Friend WithEvents lblHintNew As GCA5.MiserAutoHeightLabel
    Friend WithEvents pnlRequirements As System.Windows.Forms.Panel
End Class
