<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrWeaponModeLineMelee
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
    Me.lblNotes = New System.Windows.Forms.Label
    Me.lblST = New System.Windows.Forms.Label
    Me.lblLevel = New System.Windows.Forms.Label
    Me.lblReach = New System.Windows.Forms.Label
    Me.lblDamage = New System.Windows.Forms.Label
    Me.lblMode = New System.Windows.Forms.Label
    Me.cmbDamageBasedOn = New System.Windows.Forms.ComboBox
    Me.lblItemNotes = New GCA5.MiserAutoHeightLabel
    Me.lblBreak = New System.Windows.Forms.Label
    Me.SuspendLayout()
    '
    'lblNotes
    '
    Me.lblNotes.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblNotes.Location = New System.Drawing.Point(517, 0)
    Me.lblNotes.Name = "lblNotes"
    Me.lblNotes.Size = New System.Drawing.Size(41, 15)
    Me.lblNotes.TabIndex = 60
    Me.lblNotes.Text = "Notes"
    Me.lblNotes.Visible = False
    '
    'lblST
    '
    Me.lblST.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblST.Location = New System.Drawing.Point(429, 0)
    Me.lblST.Name = "lblST"
    Me.lblST.Size = New System.Drawing.Size(38, 15)
    Me.lblST.TabIndex = 56
    Me.lblST.Text = "ST"
    Me.lblST.Visible = False
    '
    'lblLevel
    '
    Me.lblLevel.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblLevel.Location = New System.Drawing.Point(347, 0)
    Me.lblLevel.Name = "lblLevel"
    Me.lblLevel.Size = New System.Drawing.Size(76, 15)
    Me.lblLevel.TabIndex = 55
    Me.lblLevel.Text = "Level (Parry)"
    Me.lblLevel.Visible = False
    '
    'lblReach
    '
    Me.lblReach.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblReach.Location = New System.Drawing.Point(292, 0)
    Me.lblReach.Name = "lblReach"
    Me.lblReach.Size = New System.Drawing.Size(49, 15)
    Me.lblReach.TabIndex = 51
    Me.lblReach.Text = "Reach"
    Me.lblReach.Visible = False
    '
    'lblDamage
    '
    Me.lblDamage.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblDamage.Location = New System.Drawing.Point(181, 0)
    Me.lblDamage.Name = "lblDamage"
    Me.lblDamage.Size = New System.Drawing.Size(105, 15)
    Me.lblDamage.TabIndex = 50
    Me.lblDamage.Text = "Damage"
    Me.lblDamage.Visible = False
    '
    'lblMode
    '
    Me.lblMode.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblMode.Location = New System.Drawing.Point(3, 0)
    Me.lblMode.Name = "lblMode"
    Me.lblMode.Size = New System.Drawing.Size(172, 15)
    Me.lblMode.TabIndex = 49
    Me.lblMode.Text = "Mode"
    Me.lblMode.Visible = False
    '
    'cmbDamageBasedOn
    '
    Me.cmbDamageBasedOn.Location = New System.Drawing.Point(128, 3)
    Me.cmbDamageBasedOn.Name = "cmbDamageBasedOn"
    Me.cmbDamageBasedOn.Size = New System.Drawing.Size(260, 21)
    Me.cmbDamageBasedOn.TabIndex = 65
    Me.cmbDamageBasedOn.Visible = False
    '
    'lblItemNotes
    '
    Me.lblItemNotes.BackColor = System.Drawing.SystemColors.Info
    Me.lblItemNotes.ForeColor = System.Drawing.SystemColors.InfoText
    Me.lblItemNotes.Location = New System.Drawing.Point(49, 11)
    Me.lblItemNotes.Name = "lblItemNotes"
    Me.lblItemNotes.Size = New System.Drawing.Size(150, 13)
    Me.lblItemNotes.TabIndex = 66
    Me.lblItemNotes.Text = "MiserAutoHeightLabel1"
    Me.lblItemNotes.Visible = False
    '
    'lblBreak
    '
    Me.lblBreak.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblBreak.Location = New System.Drawing.Point(473, 0)
    Me.lblBreak.Name = "lblBreak"
    Me.lblBreak.Size = New System.Drawing.Size(38, 15)
    Me.lblBreak.TabIndex = 67
    Me.lblBreak.Text = "Break"
    Me.lblBreak.Visible = False
    '
    'usrWeaponModeLineMelee
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.lblBreak)
    Me.Controls.Add(Me.lblItemNotes)
    Me.Controls.Add(Me.cmbDamageBasedOn)
    Me.Controls.Add(Me.lblNotes)
    Me.Controls.Add(Me.lblST)
    Me.Controls.Add(Me.lblLevel)
    Me.Controls.Add(Me.lblReach)
    Me.Controls.Add(Me.lblDamage)
    Me.Controls.Add(Me.lblMode)
    Me.Name = "usrWeaponModeLineMelee"
    Me.Size = New System.Drawing.Size(563, 42)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents lblNotes As System.Windows.Forms.Label
  Friend WithEvents lblST As System.Windows.Forms.Label
  Friend WithEvents lblLevel As System.Windows.Forms.Label
  Friend WithEvents lblReach As System.Windows.Forms.Label
  Friend WithEvents lblDamage As System.Windows.Forms.Label
  Friend WithEvents lblMode As System.Windows.Forms.Label
  Friend WithEvents cmbDamageBasedOn As System.Windows.Forms.ComboBox
  Friend WithEvents lblItemNotes As MiserAutoHeightLabel
  Friend WithEvents lblBreak As System.Windows.Forms.Label

End Class
