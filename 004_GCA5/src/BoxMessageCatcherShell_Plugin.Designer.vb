<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxMessageCatcherShell_Plugin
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
        Me.usrMessageCatcher = New GCA5.BoxMessageCatcher()
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.DarkOrchid
        Me.pnlSurface.Controls.Add(Me.usrMessageCatcher)
        Me.pnlSurface.Location = New System.Drawing.Point(0, 13)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(377, 253)
        Me.pnlSurface.TabIndex = 3
        '
        'usrMessageCatcher
        '
        Me.usrMessageCatcher.Character = Nothing
        Me.usrMessageCatcher.Location = New System.Drawing.Point(3, 3)
        Me.usrMessageCatcher.Name = "usrMessageCatcher"
        Me.usrMessageCatcher.Size = New System.Drawing.Size(298, 35)
        Me.usrMessageCatcher.TabIndex = 0
        Me.usrMessageCatcher.Title = "Messages"
        '
        'BoxMessageCatcherShell_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Size = New System.Drawing.Size(392, 274)
        Me.pnlSurface.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents usrMessageCatcher As GCA5.BoxMessageCatcher

End Class
