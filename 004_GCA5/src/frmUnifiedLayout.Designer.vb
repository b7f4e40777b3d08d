<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnifiedLayout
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnifiedLayout))
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.btnMoveUp = New System.Windows.Forms.Button()
    Me.btnMoveDown = New System.Windows.Forms.Button()
    Me.lstBox = New System.Windows.Forms.ListBox()
    Me.Label21 = New System.Windows.Forms.Label()
    Me.edtColumnWidths = New C1.Win.C1Input.C1NumericEdit()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.cmbBorderWidths = New System.Windows.Forms.ComboBox()
    Me.btnReset = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.edtGutters = New C1.Win.C1Input.C1NumericEdit()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.chkShowBox = New System.Windows.Forms.CheckBox()
    Me.grpCurrent = New System.Windows.Forms.GroupBox()
    Me.btnResetGeneral = New System.Windows.Forms.Button()
    Me.MiserAutoHeightLabel4 = New GCA5.MiserAutoHeightLabel()
    Me.MiserAutoHeightLabel2 = New GCA5.MiserAutoHeightLabel()
    Me.MiserAutoHeightLabel3 = New GCA5.MiserAutoHeightLabel()
    Me.MiserAutoHeightLabel1 = New GCA5.MiserAutoHeightLabel()
    Me.GroupBox2.SuspendLayout()
    CType(Me.edtColumnWidths, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox1.SuspendLayout()
    Me.Panel3.SuspendLayout()
    CType(Me.edtGutters, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel2.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.grpCurrent.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox2
    '
    Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox2.BackColor = System.Drawing.SystemColors.Window
    Me.GroupBox2.Controls.Add(Me.btnMoveUp)
    Me.GroupBox2.Controls.Add(Me.btnMoveDown)
    Me.GroupBox2.Controls.Add(Me.lstBox)
    Me.GroupBox2.Controls.Add(Me.Label21)
    Me.GroupBox2.Controls.Add(Me.btnReset)
    Me.GroupBox2.ForeColor = System.Drawing.SystemColors.WindowText
    Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(260, 402)
    Me.GroupBox2.TabIndex = 0
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Display Order"
    '
    'btnMoveUp
    '
    Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnMoveUp.Image = My.Resources.Resources.alpha_16_indicate_sort_up_gray
    Me.btnMoveUp.Location = New System.Drawing.Point(232, 19)
    Me.btnMoveUp.Name = "btnMoveUp"
    Me.btnMoveUp.Size = New System.Drawing.Size(22, 23)
    Me.btnMoveUp.TabIndex = 6
    Me.btnMoveUp.UseVisualStyleBackColor = True
    '
    'btnMoveDown
    '
    Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnMoveDown.Image = My.Resources.Resources.alpha_16_indicate_sort_down_gray
    Me.btnMoveDown.Location = New System.Drawing.Point(232, 48)
    Me.btnMoveDown.Name = "btnMoveDown"
    Me.btnMoveDown.Size = New System.Drawing.Size(22, 23)
    Me.btnMoveDown.TabIndex = 7
    Me.btnMoveDown.UseVisualStyleBackColor = True
    '
    'lstBox
    '
    Me.lstBox.AllowDrop = True
    Me.lstBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstBox.DisplayMember = "ControlName"
    Me.lstBox.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lstBox.FormattingEnabled = True
    Me.lstBox.IntegralHeight = False
    Me.lstBox.Location = New System.Drawing.Point(6, 19)
    Me.lstBox.Name = "lstBox"
    Me.lstBox.Size = New System.Drawing.Size(220, 294)
    Me.lstBox.TabIndex = 0
    '
    'Label21
    '
    Me.Label21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label21.BackColor = System.Drawing.SystemColors.Info
    Me.Label21.ForeColor = System.Drawing.SystemColors.InfoText
    Me.Label21.Location = New System.Drawing.Point(6, 316)
    Me.Label21.Name = "Label21"
    Me.Label21.Size = New System.Drawing.Size(220, 54)
    Me.Label21.TabIndex = 1
    Me.Label21.Text = "Use the up and down buttons to change the order in which the boxes appear in the " & _
        "main window's display area."
    '
    'edtColumnWidths
    '
    Me.edtColumnWidths.DataType = GetType(Short)
    Me.edtColumnWidths.EditFormat.Inherit = CType(414, C1.Win.C1Input.FormatInfoInheritFlags)
    Me.edtColumnWidths.EditFormat.TrimStart = True
    Me.edtColumnWidths.FormatType = CType(10, C1.Win.C1Input.FormatTypeEnum)
    Me.edtColumnWidths.ImagePadding = New System.Windows.Forms.Padding(0)
    Me.edtColumnWidths.Location = New System.Drawing.Point(151, 6)
    Me.edtColumnWidths.MaxLength = 3
    Me.edtColumnWidths.Name = "edtColumnWidths"
    Me.edtColumnWidths.Size = New System.Drawing.Size(112, 18)
    Me.edtColumnWidths.TabIndex = 5
    Me.edtColumnWidths.Tag = Nothing
    Me.edtColumnWidths.Value = CType(400, Short)
    Me.edtColumnWidths.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(3, 9)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(123, 13)
    Me.Label3.TabIndex = 4
    Me.Label3.Text = "Column widths (250-800)"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(3, 6)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(71, 13)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Border widths"
    '
    'cmbBorderWidths
    '
    Me.cmbBorderWidths.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbBorderWidths.FormattingEnabled = True
    Me.cmbBorderWidths.Items.AddRange(New Object() {"None", "Fine", "Narrow", "Standard", "Wide", "Jumbo"})
    Me.cmbBorderWidths.Location = New System.Drawing.Point(151, 3)
    Me.cmbBorderWidths.Name = "cmbBorderWidths"
    Me.cmbBorderWidths.Size = New System.Drawing.Size(112, 21)
    Me.cmbBorderWidths.TabIndex = 3
    '
    'btnReset
    '
    Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnReset.Location = New System.Drawing.Point(6, 373)
    Me.btnReset.Name = "btnReset"
    Me.btnReset.Size = New System.Drawing.Size(75, 23)
    Me.btnReset.TabIndex = 2
    Me.btnReset.Text = "Reset"
    Me.btnReset.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(475, 420)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 4
    Me.btnCancel.Text = "&Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.Location = New System.Drawing.Point(394, 420)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(75, 23)
    Me.btnOK.TabIndex = 3
    Me.btnOK.Text = "&OK"
    Me.btnOK.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
    Me.GroupBox1.Controls.Add(Me.btnResetGeneral)
    Me.GroupBox1.Controls.Add(Me.Panel3)
    Me.GroupBox1.Controls.Add(Me.Panel2)
    Me.GroupBox1.Controls.Add(Me.Panel1)
    Me.GroupBox1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.GroupBox1.Location = New System.Drawing.Point(278, 126)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(272, 288)
    Me.GroupBox1.TabIndex = 1
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "General Settings"
    '
    'Panel3
    '
    Me.Panel3.AutoSize = True
    Me.Panel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.Panel3.Controls.Add(Me.edtGutters)
    Me.Panel3.Controls.Add(Me.Label1)
    Me.Panel3.Controls.Add(Me.MiserAutoHeightLabel2)
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel3.Location = New System.Drawing.Point(3, 140)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(266, 71)
    Me.Panel3.TabIndex = 14
    '
    'edtGutters
    '
    Me.edtGutters.DataType = GetType(Short)
    Me.edtGutters.EditFormat.Inherit = CType(414, C1.Win.C1Input.FormatInfoInheritFlags)
    Me.edtGutters.EditFormat.TrimStart = True
    Me.edtGutters.FormatType = CType(10, C1.Win.C1Input.FormatTypeEnum)
    Me.edtGutters.ImagePadding = New System.Windows.Forms.Padding(0)
    Me.edtGutters.Location = New System.Drawing.Point(151, 3)
    Me.edtGutters.MaxLength = 2
    Me.edtGutters.Name = "edtGutters"
    Me.edtGutters.Size = New System.Drawing.Size(112, 18)
    Me.edtGutters.TabIndex = 7
    Me.edtGutters.Tag = Nothing
    Me.edtGutters.Value = CType(3, Short)
    Me.edtGutters.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(3, 6)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(71, 13)
    Me.Label1.TabIndex = 6
    Me.Label1.Text = "Gutters (3-30)"
    '
    'Panel2
    '
    Me.Panel2.AutoSize = True
    Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.Panel2.Controls.Add(Me.edtColumnWidths)
    Me.Panel2.Controls.Add(Me.Label3)
    Me.Panel2.Controls.Add(Me.MiserAutoHeightLabel3)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel2.Location = New System.Drawing.Point(3, 78)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(266, 62)
    Me.Panel2.TabIndex = 13
    '
    'Panel1
    '
    Me.Panel1.AutoSize = True
    Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.Panel1.Controls.Add(Me.Label2)
    Me.Panel1.Controls.Add(Me.cmbBorderWidths)
    Me.Panel1.Controls.Add(Me.MiserAutoHeightLabel1)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Location = New System.Drawing.Point(3, 16)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(266, 62)
    Me.Panel1.TabIndex = 12
    '
    'chkShowBox
    '
    Me.chkShowBox.AutoSize = True
    Me.chkShowBox.Location = New System.Drawing.Point(9, 19)
    Me.chkShowBox.Name = "chkShowBox"
    Me.chkShowBox.Size = New System.Drawing.Size(92, 17)
    Me.chkShowBox.TabIndex = 5
    Me.chkShowBox.Text = "Show this box"
    Me.chkShowBox.UseVisualStyleBackColor = True
    '
    'grpCurrent
    '
    Me.grpCurrent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpCurrent.BackColor = System.Drawing.SystemColors.Window
    Me.grpCurrent.Controls.Add(Me.MiserAutoHeightLabel4)
    Me.grpCurrent.Controls.Add(Me.chkShowBox)
    Me.grpCurrent.Enabled = False
    Me.grpCurrent.ForeColor = System.Drawing.SystemColors.WindowText
    Me.grpCurrent.Location = New System.Drawing.Point(278, 12)
    Me.grpCurrent.Name = "grpCurrent"
    Me.grpCurrent.Size = New System.Drawing.Size(272, 108)
    Me.grpCurrent.TabIndex = 5
    Me.grpCurrent.TabStop = False
    Me.grpCurrent.Text = "Current Box Settings"
    '
    'btnResetGeneral
    '
    Me.btnResetGeneral.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnResetGeneral.Location = New System.Drawing.Point(6, 259)
    Me.btnResetGeneral.Name = "btnResetGeneral"
    Me.btnResetGeneral.Size = New System.Drawing.Size(75, 23)
    Me.btnResetGeneral.TabIndex = 15
    Me.btnResetGeneral.Text = "Reset"
    Me.btnResetGeneral.UseVisualStyleBackColor = True
    '
    'MiserAutoHeightLabel4
    '
    Me.MiserAutoHeightLabel4.BackColor = System.Drawing.SystemColors.Info
    Me.MiserAutoHeightLabel4.ForeColor = System.Drawing.SystemColors.InfoText
    Me.MiserAutoHeightLabel4.Location = New System.Drawing.Point(6, 42)
    Me.MiserAutoHeightLabel4.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.MiserAutoHeightLabel4.Name = "MiserAutoHeightLabel4"
    Me.MiserAutoHeightLabel4.Size = New System.Drawing.Size(260, 51)
    Me.MiserAutoHeightLabel4.TabIndex = 10
    Me.MiserAutoHeightLabel4.Text = "Check this box to have the control appear on Unified View. Plugins that you disab" & _
        "le on the Plugins dialog will not be available for use and will not appear on th" & _
        "is dialog."
    '
    'MiserAutoHeightLabel2
    '
    Me.MiserAutoHeightLabel2.BackColor = System.Drawing.SystemColors.Info
    Me.MiserAutoHeightLabel2.ForeColor = System.Drawing.SystemColors.InfoText
    Me.MiserAutoHeightLabel2.Location = New System.Drawing.Point(3, 27)
    Me.MiserAutoHeightLabel2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.MiserAutoHeightLabel2.Name = "MiserAutoHeightLabel2"
    Me.MiserAutoHeightLabel2.Size = New System.Drawing.Size(260, 38)
    Me.MiserAutoHeightLabel2.TabIndex = 10
    Me.MiserAutoHeightLabel2.Text = "The gutter is the number of pixels of space around a box, so twice the gutter val" & _
        "ue is the space between box borders."
    '
    'MiserAutoHeightLabel3
    '
    Me.MiserAutoHeightLabel3.BackColor = System.Drawing.SystemColors.Info
    Me.MiserAutoHeightLabel3.ForeColor = System.Drawing.SystemColors.InfoText
    Me.MiserAutoHeightLabel3.Location = New System.Drawing.Point(3, 30)
    Me.MiserAutoHeightLabel3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.MiserAutoHeightLabel3.Name = "MiserAutoHeightLabel3"
    Me.MiserAutoHeightLabel3.Size = New System.Drawing.Size(260, 26)
    Me.MiserAutoHeightLabel3.TabIndex = 11
    Me.MiserAutoHeightLabel3.Text = "The width of each box that honors single-column sizing, not counting gutters."
    '
    'MiserAutoHeightLabel1
    '
    Me.MiserAutoHeightLabel1.BackColor = System.Drawing.SystemColors.Info
    Me.MiserAutoHeightLabel1.ForeColor = System.Drawing.SystemColors.InfoText
    Me.MiserAutoHeightLabel1.Location = New System.Drawing.Point(3, 30)
    Me.MiserAutoHeightLabel1.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.MiserAutoHeightLabel1.Name = "MiserAutoHeightLabel1"
    Me.MiserAutoHeightLabel1.Size = New System.Drawing.Size(260, 26)
    Me.MiserAutoHeightLabel1.TabIndex = 9
    Me.MiserAutoHeightLabel1.Text = "Fine is one pixel wide, and each step up adds two more pixels to the width."
    '
    'frmUnifiedLayout
    '
    Me.AcceptButton = Me.btnOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(562, 455)
    Me.Controls.Add(Me.grpCurrent)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.GroupBox2)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmUnifiedLayout"
    Me.Text = "Unified View Layout"
    Me.GroupBox2.ResumeLayout(False)
    CType(Me.edtColumnWidths, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.Panel3.ResumeLayout(False)
    Me.Panel3.PerformLayout()
    CType(Me.edtGutters, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel2.ResumeLayout(False)
    Me.Panel2.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.grpCurrent.ResumeLayout(False)
    Me.grpCurrent.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents edtColumnWidths As C1.Win.C1Input.C1NumericEdit
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents lstBox As System.Windows.Forms.ListBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents cmbBorderWidths As System.Windows.Forms.ComboBox
  Friend WithEvents Label21 As System.Windows.Forms.Label
  Friend WithEvents btnReset As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents btnMoveUp As System.Windows.Forms.Button
  Friend WithEvents btnMoveDown As System.Windows.Forms.Button
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents edtGutters As C1.Win.C1Input.C1NumericEdit
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents MiserAutoHeightLabel2 As GCA5.MiserAutoHeightLabel
  Friend WithEvents MiserAutoHeightLabel1 As GCA5.MiserAutoHeightLabel
  Friend WithEvents MiserAutoHeightLabel3 As GCA5.MiserAutoHeightLabel
  Friend WithEvents chkShowBox As System.Windows.Forms.CheckBox
  Friend WithEvents grpCurrent As System.Windows.Forms.GroupBox
  Friend WithEvents MiserAutoHeightLabel4 As GCA5.MiserAutoHeightLabel
  Friend WithEvents Panel3 As System.Windows.Forms.Panel
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents btnResetGeneral As System.Windows.Forms.Button

End Class
