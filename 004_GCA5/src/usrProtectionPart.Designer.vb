<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrProtectionPart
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.pnlEdits = New System.Windows.Forms.Panel
        Me.pnlDR = New System.Windows.Forms.Panel
        Me.txtDR = New System.Windows.Forms.TextBox
        Me.lblPanelDR = New System.Windows.Forms.Label
        Me.pnlDB = New System.Windows.Forms.Panel
        Me.txtDB = New System.Windows.Forms.TextBox
        Me.lblPanelDB = New System.Windows.Forms.Label
        Me.pnlContent.SuspendLayout()
        Me.pnlEdits.SuspendLayout()
        Me.pnlDR.SuspendLayout()
        Me.pnlDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "DB"
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.pnlEdits)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(3, 3)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(234, 116)
        Me.pnlContent.TabIndex = 3
        '
        'pnlEdits
        '
        Me.pnlEdits.Controls.Add(Me.pnlDR)
        Me.pnlEdits.Controls.Add(Me.pnlDB)
        Me.pnlEdits.Location = New System.Drawing.Point(3, 47)
        Me.pnlEdits.Name = "pnlEdits"
        Me.pnlEdits.Size = New System.Drawing.Size(200, 66)
        Me.pnlEdits.TabIndex = 6
        Me.pnlEdits.Visible = False
        '
        'pnlDR
        '
        Me.pnlDR.Controls.Add(Me.txtDR)
        Me.pnlDR.Controls.Add(Me.lblPanelDR)
        Me.pnlDR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDR.Location = New System.Drawing.Point(0, 0)
        Me.pnlDR.Name = "pnlDR"
        Me.pnlDR.Size = New System.Drawing.Size(200, 38)
        Me.pnlDR.TabIndex = 4
        '
        'txtDR
        '
        Me.txtDR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDR.Location = New System.Drawing.Point(0, 0)
        Me.txtDR.Multiline = True
        Me.txtDR.Name = "txtDR"
        Me.txtDR.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDR.Size = New System.Drawing.Size(200, 38)
        Me.txtDR.TabIndex = 4
        '
        'lblPanelDR
        '
        Me.lblPanelDR.AutoSize = True
        Me.lblPanelDR.Location = New System.Drawing.Point(3, 6)
        Me.lblPanelDR.Name = "lblPanelDR"
        Me.lblPanelDR.Size = New System.Drawing.Size(23, 13)
        Me.lblPanelDR.TabIndex = 5
        Me.lblPanelDR.Text = "DR"
        '
        'pnlDB
        '
        Me.pnlDB.Controls.Add(Me.txtDB)
        Me.pnlDB.Controls.Add(Me.lblPanelDB)
        Me.pnlDB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDB.Location = New System.Drawing.Point(0, 38)
        Me.pnlDB.Name = "pnlDB"
        Me.pnlDB.Size = New System.Drawing.Size(200, 28)
        Me.pnlDB.TabIndex = 5
        '
        'txtDB
        '
        Me.txtDB.Location = New System.Drawing.Point(47, 3)
        Me.txtDB.Name = "txtDB"
        Me.txtDB.Size = New System.Drawing.Size(100, 20)
        Me.txtDB.TabIndex = 4
        '
        'lblPanelDB
        '
        Me.lblPanelDB.AutoSize = True
        Me.lblPanelDB.Location = New System.Drawing.Point(0, 6)
        Me.lblPanelDB.Name = "lblPanelDB"
        Me.lblPanelDB.Size = New System.Drawing.Size(22, 13)
        Me.lblPanelDB.TabIndex = 5
        Me.lblPanelDB.Text = "DB"
        '
        'usrProtectionPart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Controls.Add(Me.pnlContent)
        Me.Name = "usrProtectionPart"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(240, 122)
        Me.pnlContent.ResumeLayout(False)
        Me.pnlEdits.ResumeLayout(False)
        Me.pnlDR.ResumeLayout(False)
        Me.pnlDR.PerformLayout()
        Me.pnlDB.ResumeLayout(False)
        Me.pnlDB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents txtDR As System.Windows.Forms.TextBox
    Friend WithEvents pnlDB As System.Windows.Forms.Panel
    Friend WithEvents txtDB As System.Windows.Forms.TextBox
    Friend WithEvents lblPanelDB As System.Windows.Forms.Label
    Friend WithEvents pnlDR As System.Windows.Forms.Panel
    Friend WithEvents lblPanelDR As System.Windows.Forms.Label
    Friend WithEvents pnlEdits As System.Windows.Forms.Panel

End Class
