<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleProtectionBlock
    Inherits System.Windows.Forms.UserControl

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
        Me.pnlSurface = New System.Windows.Forms.Panel
        Me.boxProtect = New GCA5.BoxProtectionShell_Plugin
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.Controls.Add(Me.boxProtect)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(263, 195)
        Me.pnlSurface.TabIndex = 0
        '
        'boxProtect
        '
        Me.boxProtect.BorderWidth = 0
        Me.boxProtect.Character = Nothing
        Me.boxProtect.ColumnSpan = 0
        Me.boxProtect.Dock = System.Windows.Forms.DockStyle.Top
        Me.boxProtect.InstanceKey = Nothing
        Me.boxProtect.Location = New System.Drawing.Point(0, 0)
        Me.boxProtect.Name = "boxProtect"
        Me.boxProtect.ShowOptionsButton = False
        Me.boxProtect.ShowProtectionButton = True
        Me.boxProtect.Size = New System.Drawing.Size(263, 44)
        Me.boxProtect.SubduedTitle = False
        Me.boxProtect.TabIndex = 1
        Me.boxProtect.Title = "Protection"
        Me.boxProtect.TraitType = Nothing
        '
        'PartyConsoleProtectionBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleProtectionBlock"
        Me.Size = New System.Drawing.Size(263, 311)
        Me.pnlSurface.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents boxProtect As GCA5.BoxProtectionShell_Plugin

End Class
