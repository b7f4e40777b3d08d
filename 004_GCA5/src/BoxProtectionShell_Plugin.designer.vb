<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxProtectionShell_Plugin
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
        Me.usrProtectionBox = New GCA5.BoxProtection()
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.DarkOrchid
        Me.pnlSurface.Controls.Add(Me.usrProtectionBox)
        Me.pnlSurface.Location = New System.Drawing.Point(3, 3)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(377, 253)
        Me.pnlSurface.TabIndex = 3
        '
        'usrProtectionBox
        '
        Me.usrProtectionBox.Character = Nothing
        Me.usrProtectionBox.DoubleWidth = False
        Me.usrProtectionBox.ExpandLocationsToFit = True
        Me.usrProtectionBox.Location = New System.Drawing.Point(3, 3)
        Me.usrProtectionBox.Name = "usrProtectionBox"
        Me.usrProtectionBox.ShowOptionsButton = True
        Me.usrProtectionBox.ShowProtectionButton = True
        Me.usrProtectionBox.Size = New System.Drawing.Size(321, 44)
        Me.usrProtectionBox.SubduedTitle = False
        Me.usrProtectionBox.TabIndex = 0
        Me.usrProtectionBox.Title = "Protection"
        '
        'BoxProtectionShell_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "BoxProtectionShell_Plugin"
        Me.Size = New System.Drawing.Size(390, 270)
        Me.pnlSurface.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents usrProtectionBox As GCA5.BoxProtection

End Class
