Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxPortraitShell_Plugin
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
        Me.usrPortraitBox = New GCA5.BoxPortrait()
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.DarkOrchid
        Me.pnlSurface.Controls.Add(Me.usrPortraitBox)
        Me.pnlSurface.Location = New System.Drawing.Point(0, 3)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(341, 253)
        Me.pnlSurface.TabIndex = 2
        '
        'usrPortraitBox
        '
        Me.usrPortraitBox.Character = Nothing
        Me.usrPortraitBox.Location = New System.Drawing.Point(3, 3)
        Me.usrPortraitBox.Name = "usrPortraitBox"
        Me.usrPortraitBox.Size = New System.Drawing.Size(322, 43)
        Me.usrPortraitBox.TabIndex = 0
        Me.usrPortraitBox.Title = "Portrait"
        '
        'BoxPortraitShell_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Size = New System.Drawing.Size(376, 334)
        Me.pnlSurface.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents usrPortraitBox As GCA5.BoxPortrait

End Class
