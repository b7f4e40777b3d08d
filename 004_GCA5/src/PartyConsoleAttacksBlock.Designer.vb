<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleAttacksBlock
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
    Me.pnlSurface = New System.Windows.Forms.Panel()
    Me.boxRangedAttacks = New GCA5.BoxAttackModes_Plugin()
    Me.boxMeleeAttacks = New GCA5.BoxAttackModes_Plugin()
    Me.pnlSurface.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlSurface
    '
    Me.pnlSurface.Controls.Add(Me.boxRangedAttacks)
    Me.pnlSurface.Controls.Add(Me.boxMeleeAttacks)
    Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
    Me.pnlSurface.Name = "pnlSurface"
    Me.pnlSurface.Size = New System.Drawing.Size(431, 259)
    Me.pnlSurface.TabIndex = 1
    '
    'boxRangedAttacks
    '
    Me.boxRangedAttacks.BorderWidth = 2
    Me.boxRangedAttacks.Character = Nothing
    Me.boxRangedAttacks.ColumnSpan = 1
    Me.boxRangedAttacks.Dock = System.Windows.Forms.DockStyle.Top
    Me.boxRangedAttacks.DoubleWidth = False
    Me.boxRangedAttacks.InstanceKey = Nothing
    Me.boxRangedAttacks.ItemType = 101
    Me.boxRangedAttacks.Location = New System.Drawing.Point(0, 54)
    Me.boxRangedAttacks.Name = "boxRangedAttacks"
    Me.boxRangedAttacks.ShadeAltLines = True
    Me.boxRangedAttacks.Size = New System.Drawing.Size(431, 54)
    Me.boxRangedAttacks.SubduedTitle = True
    Me.boxRangedAttacks.TabIndex = 3
    Me.boxRangedAttacks.Title = "Ranged Attacks"
    Me.boxRangedAttacks.TraitType = GCA5Engine.TraitTypes.Plugin
    '
    'boxMeleeAttacks
    '
    Me.boxMeleeAttacks.BorderWidth = 2
    Me.boxMeleeAttacks.Character = Nothing
    Me.boxMeleeAttacks.ColumnSpan = 1
    Me.boxMeleeAttacks.Dock = System.Windows.Forms.DockStyle.Top
    Me.boxMeleeAttacks.DoubleWidth = False
    Me.boxMeleeAttacks.InstanceKey = Nothing
    Me.boxMeleeAttacks.ItemType = 100
    Me.boxMeleeAttacks.Location = New System.Drawing.Point(0, 0)
    Me.boxMeleeAttacks.Name = "boxMeleeAttacks"
    Me.boxMeleeAttacks.ShadeAltLines = True
    Me.boxMeleeAttacks.Size = New System.Drawing.Size(431, 54)
    Me.boxMeleeAttacks.SubduedTitle = True
    Me.boxMeleeAttacks.TabIndex = 4
    Me.boxMeleeAttacks.Title = "Melee Attacks"
    Me.boxMeleeAttacks.TraitType = GCA5Engine.TraitTypes.Plugin
    '
    'PartyConsoleAttacksBlock
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.pnlSurface)
    Me.Name = "PartyConsoleAttacksBlock"
    Me.Size = New System.Drawing.Size(431, 428)
    Me.pnlSurface.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents pnlSurface As System.Windows.Forms.Panel
  Friend WithEvents boxRangedAttacks As GCA5.BoxAttackModes_Plugin
  Friend WithEvents boxMeleeAttacks As GCA5.BoxAttackModes_Plugin

End Class
