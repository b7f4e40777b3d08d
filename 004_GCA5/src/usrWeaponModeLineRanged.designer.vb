<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrWeaponModeLineRanged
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
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.lblLC = New System.Windows.Forms.Label()
        Me.lblRcl = New System.Windows.Forms.Label()
        Me.lblBulk = New System.Windows.Forms.Label()
        Me.lblST = New System.Windows.Forms.Label()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.lblShots = New System.Windows.Forms.Label()
        Me.lblRoF = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.lblAcc = New System.Windows.Forms.Label()
        Me.lblDamage = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.cmbDamageBasedOn = New System.Windows.Forms.ComboBox()
        Me.lblMalf = New System.Windows.Forms.Label()
        Me.lblItemNotes = New GCA5.MiserAutoHeightLabel()
        Me.SuspendLayout()
        '
        'lblNotes
        '
        Me.lblNotes.BackColor = System.Drawing.SystemColors.Window
        Me.lblNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNotes.Location = New System.Drawing.Point(579, 0)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(41, 15)
        Me.lblNotes.TabIndex = 48
        Me.lblNotes.Text = "[1,2,3]"
        Me.lblNotes.Visible = False
        '
        'lblLC
        '
        Me.lblLC.BackColor = System.Drawing.SystemColors.Window
        Me.lblLC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLC.Location = New System.Drawing.Point(513, 0)
        Me.lblLC.Name = "lblLC"
        Me.lblLC.Size = New System.Drawing.Size(24, 15)
        Me.lblLC.TabIndex = 47
        Me.lblLC.Text = "2"
        Me.lblLC.Visible = False
        '
        'lblRcl
        '
        Me.lblRcl.BackColor = System.Drawing.SystemColors.Window
        Me.lblRcl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRcl.Location = New System.Drawing.Point(483, 0)
        Me.lblRcl.Name = "lblRcl"
        Me.lblRcl.Size = New System.Drawing.Size(24, 15)
        Me.lblRcl.TabIndex = 46
        Me.lblRcl.Text = "2"
        Me.lblRcl.Visible = False
        '
        'lblBulk
        '
        Me.lblBulk.BackColor = System.Drawing.SystemColors.Window
        Me.lblBulk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBulk.Location = New System.Drawing.Point(447, 0)
        Me.lblBulk.Name = "lblBulk"
        Me.lblBulk.Size = New System.Drawing.Size(30, 15)
        Me.lblBulk.TabIndex = 45
        Me.lblBulk.Text = "10"
        Me.lblBulk.Visible = False
        '
        'lblST
        '
        Me.lblST.BackColor = System.Drawing.SystemColors.Window
        Me.lblST.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST.Location = New System.Drawing.Point(408, 0)
        Me.lblST.Name = "lblST"
        Me.lblST.Size = New System.Drawing.Size(33, 15)
        Me.lblST.TabIndex = 44
        Me.lblST.Text = "20M+"
        Me.lblST.Visible = False
        '
        'lblLevel
        '
        Me.lblLevel.BackColor = System.Drawing.SystemColors.Window
        Me.lblLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLevel.Location = New System.Drawing.Point(369, 0)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(33, 15)
        Me.lblLevel.TabIndex = 43
        Me.lblLevel.Text = "14"
        Me.lblLevel.Visible = False
        '
        'lblShots
        '
        Me.lblShots.BackColor = System.Drawing.SystemColors.Window
        Me.lblShots.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblShots.Location = New System.Drawing.Point(318, 0)
        Me.lblShots.Name = "lblShots"
        Me.lblShots.Size = New System.Drawing.Size(45, 15)
        Me.lblShots.TabIndex = 42
        Me.lblShots.Text = "25+1(3)"
        Me.lblShots.Visible = False
        '
        'lblRoF
        '
        Me.lblRoF.BackColor = System.Drawing.SystemColors.Window
        Me.lblRoF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRoF.Location = New System.Drawing.Point(282, 0)
        Me.lblRoF.Name = "lblRoF"
        Me.lblRoF.Size = New System.Drawing.Size(30, 15)
        Me.lblRoF.TabIndex = 41
        Me.lblRoF.Text = "25!"
        Me.lblRoF.Visible = False
        '
        'lblRange
        '
        Me.lblRange.BackColor = System.Drawing.SystemColors.Window
        Me.lblRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRange.Location = New System.Drawing.Point(226, 0)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(50, 30)
        Me.lblRange.TabIndex = 40
        Me.lblRange.Text = "2000 / 20000"
        Me.lblRange.Visible = False
        '
        'lblAcc
        '
        Me.lblAcc.BackColor = System.Drawing.SystemColors.Window
        Me.lblAcc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAcc.Location = New System.Drawing.Point(190, 0)
        Me.lblAcc.Name = "lblAcc"
        Me.lblAcc.Size = New System.Drawing.Size(30, 15)
        Me.lblAcc.TabIndex = 39
        Me.lblAcc.Text = "4+2"
        Me.lblAcc.Visible = False
        '
        'lblDamage
        '
        Me.lblDamage.BackColor = System.Drawing.SystemColors.Window
        Me.lblDamage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDamage.Location = New System.Drawing.Point(134, 0)
        Me.lblDamage.Name = "lblDamage"
        Me.lblDamage.Size = New System.Drawing.Size(50, 15)
        Me.lblDamage.TabIndex = 38
        Me.lblDamage.Text = "Damage"
        Me.lblDamage.Visible = False
        '
        'lblMode
        '
        Me.lblMode.BackColor = System.Drawing.SystemColors.Window
        Me.lblMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMode.Location = New System.Drawing.Point(3, 0)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(125, 15)
        Me.lblMode.TabIndex = 37
        Me.lblMode.Text = "Mode"
        Me.lblMode.Visible = False
        '
        'cmbDamageBasedOn
        '
        Me.cmbDamageBasedOn.Location = New System.Drawing.Point(134, 15)
        Me.cmbDamageBasedOn.Name = "cmbDamageBasedOn"
        Me.cmbDamageBasedOn.Size = New System.Drawing.Size(360, 21)
        Me.cmbDamageBasedOn.TabIndex = 63
        Me.cmbDamageBasedOn.Visible = False
        '
        'lblMalf
        '
        Me.lblMalf.BackColor = System.Drawing.SystemColors.Window
        Me.lblMalf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMalf.Location = New System.Drawing.Point(543, 0)
        Me.lblMalf.Name = "lblMalf"
        Me.lblMalf.Size = New System.Drawing.Size(30, 15)
        Me.lblMalf.TabIndex = 68
        Me.lblMalf.Text = "2"
        Me.lblMalf.Visible = False
        '
        'lblItemNotes
        '
        Me.lblItemNotes.BackColor = System.Drawing.SystemColors.Info
        Me.lblItemNotes.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblItemNotes.Location = New System.Drawing.Point(79, 23)
        Me.lblItemNotes.Name = "lblItemNotes"
        Me.lblItemNotes.Size = New System.Drawing.Size(150, 13)
        Me.lblItemNotes.TabIndex = 67
        Me.lblItemNotes.Text = "MiserAutoHeightLabel1"
        Me.lblItemNotes.Visible = False
        '
        'usrWeaponModeLineRanged
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblMalf)
        Me.Controls.Add(Me.lblItemNotes)
        Me.Controls.Add(Me.cmbDamageBasedOn)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.lblLC)
        Me.Controls.Add(Me.lblRcl)
        Me.Controls.Add(Me.lblBulk)
        Me.Controls.Add(Me.lblST)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.lblShots)
        Me.Controls.Add(Me.lblRoF)
        Me.Controls.Add(Me.lblRange)
        Me.Controls.Add(Me.lblAcc)
        Me.Controls.Add(Me.lblDamage)
        Me.Controls.Add(Me.lblMode)
        Me.Name = "usrWeaponModeLineRanged"
        Me.Size = New System.Drawing.Size(625, 39)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents lblLC As System.Windows.Forms.Label
    Friend WithEvents lblRcl As System.Windows.Forms.Label
    Friend WithEvents lblBulk As System.Windows.Forms.Label
    Friend WithEvents lblST As System.Windows.Forms.Label
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lblShots As System.Windows.Forms.Label
    Friend WithEvents lblRoF As System.Windows.Forms.Label
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents lblAcc As System.Windows.Forms.Label
    Friend WithEvents lblDamage As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents cmbDamageBasedOn As System.Windows.Forms.ComboBox
    Friend WithEvents lblItemNotes As GCA5.MiserAutoHeightLabel
    Friend WithEvents lblMalf As System.Windows.Forms.Label

End Class
