<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxMoveInfoShell_Plugin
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
        Me.pnlSurface = New System.Windows.Forms.Panel
        Me.usrMoveInfoBox = New GCA5.BoxMoveInfo
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.DarkOrchid
        Me.pnlSurface.Controls.Add(Me.usrMoveInfoBox)
        Me.pnlSurface.Location = New System.Drawing.Point(-6, 28)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(345, 253)
        Me.pnlSurface.TabIndex = 2
        '
        'usrMoveInfoBox
        '
        Me.usrMoveInfoBox.AutoSize = True
        Me.usrMoveInfoBox.Character = Nothing
        Me.usrMoveInfoBox.Location = New System.Drawing.Point(3, 3)
        Me.usrMoveInfoBox.Name = "usrMoveInfoBox"
        Me.usrMoveInfoBox.ShadeAltLines = True
        Me.usrMoveInfoBox.Size = New System.Drawing.Size(300, 35)
        Me.usrMoveInfoBox.SubduedTitle = False
        Me.usrMoveInfoBox.TabIndex = 0
        Me.usrMoveInfoBox.Title = "Encumbrance & Move"
        '
        'BoxMoveInfoShell_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Size = New System.Drawing.Size(364, 308)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents usrMoveInfoBox As GCA5.BoxMoveInfo

End Class
