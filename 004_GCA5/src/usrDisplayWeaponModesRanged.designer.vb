<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrDisplayWeaponModesRanged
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrDisplayWeaponModesRanged))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblNotes = New System.Windows.Forms.Label
        Me.lblLC = New System.Windows.Forms.Label
        Me.lblRcl = New System.Windows.Forms.Label
        Me.lblBulk = New System.Windows.Forms.Label
        Me.lblST = New System.Windows.Forms.Label
        Me.lblLevel = New System.Windows.Forms.Label
        Me.lblShots = New System.Windows.Forms.Label
        Me.lblRoF = New System.Windows.Forms.Label
        Me.lblRange = New System.Windows.Forms.Label
        Me.lblAcc = New System.Windows.Forms.Label
        Me.lblDamage = New System.Windows.Forms.Label
        Me.lblMode = New System.Windows.Forms.Label
        Me.usrWeaponLine = New GCA5.usrWeaponModeLineRanged
        Me.lblMalf = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Black
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(623, 20)
        Me.lblTitle.TabIndex = 12
        Me.lblTitle.Text = "Ranged Modes"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNotes
        '
        Me.lblNotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblNotes.Location = New System.Drawing.Point(579, 20)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(41, 15)
        Me.lblNotes.TabIndex = 48
        Me.lblNotes.Text = "Notes"
        '
        'lblLC
        '
        Me.lblLC.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblLC.Location = New System.Drawing.Point(513, 20)
        Me.lblLC.Name = "lblLC"
        Me.lblLC.Size = New System.Drawing.Size(24, 15)
        Me.lblLC.TabIndex = 47
        Me.lblLC.Text = "LC"
        '
        'lblRcl
        '
        Me.lblRcl.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblRcl.Location = New System.Drawing.Point(483, 20)
        Me.lblRcl.Name = "lblRcl"
        Me.lblRcl.Size = New System.Drawing.Size(24, 15)
        Me.lblRcl.TabIndex = 46
        Me.lblRcl.Text = "Rcl"
        '
        'lblBulk
        '
        Me.lblBulk.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblBulk.Location = New System.Drawing.Point(447, 20)
        Me.lblBulk.Name = "lblBulk"
        Me.lblBulk.Size = New System.Drawing.Size(30, 15)
        Me.lblBulk.TabIndex = 45
        Me.lblBulk.Text = "Bulk"
        '
        'lblST
        '
        Me.lblST.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblST.Location = New System.Drawing.Point(408, 20)
        Me.lblST.Name = "lblST"
        Me.lblST.Size = New System.Drawing.Size(33, 15)
        Me.lblST.TabIndex = 44
        Me.lblST.Text = "ST"
        '
        'lblLevel
        '
        Me.lblLevel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblLevel.Location = New System.Drawing.Point(369, 20)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(33, 15)
        Me.lblLevel.TabIndex = 43
        Me.lblLevel.Text = "Level"
        '
        'lblShots
        '
        Me.lblShots.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblShots.Location = New System.Drawing.Point(318, 20)
        Me.lblShots.Name = "lblShots"
        Me.lblShots.Size = New System.Drawing.Size(45, 15)
        Me.lblShots.TabIndex = 42
        Me.lblShots.Text = "Shots"
        '
        'lblRoF
        '
        Me.lblRoF.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblRoF.Location = New System.Drawing.Point(282, 20)
        Me.lblRoF.Name = "lblRoF"
        Me.lblRoF.Size = New System.Drawing.Size(30, 15)
        Me.lblRoF.TabIndex = 41
        Me.lblRoF.Text = "RoF"
        '
        'lblRange
        '
        Me.lblRange.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblRange.Location = New System.Drawing.Point(226, 20)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(50, 15)
        Me.lblRange.TabIndex = 40
        Me.lblRange.Text = "Range"
        '
        'lblAcc
        '
        Me.lblAcc.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblAcc.Location = New System.Drawing.Point(190, 20)
        Me.lblAcc.Name = "lblAcc"
        Me.lblAcc.Size = New System.Drawing.Size(30, 15)
        Me.lblAcc.TabIndex = 39
        Me.lblAcc.Text = "Acc"
        '
        'lblDamage
        '
        Me.lblDamage.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblDamage.Location = New System.Drawing.Point(134, 20)
        Me.lblDamage.Name = "lblDamage"
        Me.lblDamage.Size = New System.Drawing.Size(50, 15)
        Me.lblDamage.TabIndex = 38
        Me.lblDamage.Text = "Damage"
        '
        'lblMode
        '
        Me.lblMode.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblMode.Location = New System.Drawing.Point(3, 20)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(125, 15)
        Me.lblMode.TabIndex = 37
        Me.lblMode.Text = "Mode"
        '
        'usrWeaponLine
        '
        Me.usrWeaponLine.AutoSize = True
        Me.usrWeaponLine.BackColor = System.Drawing.Color.AliceBlue
        Me.usrWeaponLine.BackgroundColor = System.Drawing.Color.White
        Me.usrWeaponLine.BorderColor = System.Drawing.Color.AliceBlue
        Me.usrWeaponLine.DamageBasedOn = ""
        Me.usrWeaponLine.Location = New System.Drawing.Point(0, 38)
        Me.usrWeaponLine.Mode = CType(resources.GetObject("usrWeaponLine.Mode"), GCA5Engine.Mode)
        Me.usrWeaponLine.ModeNumber = 0
        Me.usrWeaponLine.Name = "usrWeaponLine"
        Me.usrWeaponLine.ShadeColor = System.Drawing.Color.AliceBlue
        Me.usrWeaponLine.ShowDamageBasedOn = False
        Me.usrWeaponLine.ShowLC = True
        Me.usrWeaponLine.ShowMalf = True
        Me.usrWeaponLine.Size = New System.Drawing.Size(573, 17)
        Me.usrWeaponLine.TabIndex = 49
        Me.usrWeaponLine.TextColor = System.Drawing.Color.Black
        '
        'lblMalf
        '
        Me.lblMalf.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblMalf.Location = New System.Drawing.Point(543, 20)
        Me.lblMalf.Name = "lblMalf"
        Me.lblMalf.Size = New System.Drawing.Size(30, 15)
        Me.lblMalf.TabIndex = 50
        Me.lblMalf.Text = "Malf"
        '
        'usrDisplayWeaponModesRanged
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblMalf)
        Me.Controls.Add(Me.usrWeaponLine)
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
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "usrDisplayWeaponModesRanged"
        Me.Size = New System.Drawing.Size(623, 58)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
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
    Friend WithEvents usrWeaponLine As usrWeaponModeLineRanged
    Friend WithEvents lblMalf As System.Windows.Forms.Label

End Class
