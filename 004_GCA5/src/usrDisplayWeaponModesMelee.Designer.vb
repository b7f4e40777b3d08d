<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrDisplayWeaponModesMelee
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrDisplayWeaponModesMelee))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.lblST = New System.Windows.Forms.Label()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.lblReach = New System.Windows.Forms.Label()
        Me.lblDamage = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.usrWeaponLine = New GCA5.usrWeaponModeLineMelee()
        Me.lblBreak = New System.Windows.Forms.Label()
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
        Me.lblTitle.Size = New System.Drawing.Size(561, 20)
        Me.lblTitle.TabIndex = 49
        Me.lblTitle.Text = "Melee Modes"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(517, 20)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(41, 15)
        Me.lblNotes.TabIndex = 66
        Me.lblNotes.Text = "Notes"
        '
        'lblST
        '
        Me.lblST.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblST.Location = New System.Drawing.Point(429, 20)
        Me.lblST.Name = "lblST"
        Me.lblST.Size = New System.Drawing.Size(38, 15)
        Me.lblST.TabIndex = 65
        Me.lblST.Text = "ST"
        '
        'lblLevel
        '
        Me.lblLevel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblLevel.Location = New System.Drawing.Point(347, 20)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(76, 15)
        Me.lblLevel.TabIndex = 64
        Me.lblLevel.Text = "Level (Parry)"
        '
        'lblReach
        '
        Me.lblReach.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblReach.Location = New System.Drawing.Point(292, 20)
        Me.lblReach.Name = "lblReach"
        Me.lblReach.Size = New System.Drawing.Size(49, 15)
        Me.lblReach.TabIndex = 63
        Me.lblReach.Text = "Reach"
        '
        'lblDamage
        '
        Me.lblDamage.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblDamage.Location = New System.Drawing.Point(181, 20)
        Me.lblDamage.Name = "lblDamage"
        Me.lblDamage.Size = New System.Drawing.Size(105, 15)
        Me.lblDamage.TabIndex = 62
        Me.lblDamage.Text = "Damage"
        '
        'lblMode
        '
        Me.lblMode.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblMode.Location = New System.Drawing.Point(3, 20)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(172, 15)
        Me.lblMode.TabIndex = 61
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
        Me.usrWeaponLine.Size = New System.Drawing.Size(473, 17)
        Me.usrWeaponLine.TabIndex = 69
        Me.usrWeaponLine.TextColor = System.Drawing.Color.Black
        '
        'lblBreak
        '
        Me.lblBreak.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblBreak.Location = New System.Drawing.Point(473, 20)
        Me.lblBreak.Name = "lblBreak"
        Me.lblBreak.Size = New System.Drawing.Size(38, 15)
        Me.lblBreak.TabIndex = 70
        Me.lblBreak.Text = "Break"
        '
        'usrDisplayWeaponModesMelee
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblBreak)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.usrWeaponLine)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.lblDamage)
        Me.Controls.Add(Me.lblST)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblReach)
        Me.Controls.Add(Me.lblLevel)
        Me.Name = "usrDisplayWeaponModesMelee"
        Me.Size = New System.Drawing.Size(561, 58)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents lblST As System.Windows.Forms.Label
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lblReach As System.Windows.Forms.Label
    Friend WithEvents lblDamage As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents usrWeaponLine As GCA5.usrWeaponModeLineMelee
    Friend WithEvents lblBreak As System.Windows.Forms.Label
End Class
