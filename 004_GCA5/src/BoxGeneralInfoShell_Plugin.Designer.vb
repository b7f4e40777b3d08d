<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxGeneralInfoShell_Plugin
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
        Me.UsrGeneralInfo = New GCA5.BoxGeneralInfo()
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.DarkOrchid
        Me.pnlSurface.Controls.Add(Me.UsrGeneralInfo)
        Me.pnlSurface.Location = New System.Drawing.Point(22, 37)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(377, 253)
        Me.pnlSurface.TabIndex = 2
        '
        'UsrGeneralInfo
        '
        Me.UsrGeneralInfo.AutoSize = True
        Me.UsrGeneralInfo.Character = Nothing
        Me.UsrGeneralInfo.Location = New System.Drawing.Point(3, 3)
        Me.UsrGeneralInfo.Name = "UsrGeneralInfo"
        Me.UsrGeneralInfo.Size = New System.Drawing.Size(310, 392)
        Me.UsrGeneralInfo.TabIndex = 0
        Me.UsrGeneralInfo.Title = "General Information"
        '
        'BoxGeneralInfoShell_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Size = New System.Drawing.Size(434, 382)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents UsrGeneralInfo As GCA5.BoxGeneralInfo

End Class
