<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleAdjustmentsBlock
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
        Me.pnlContents = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtApplyDamage = New System.Windows.Forms.TextBox()
        Me.txtRecoverFP = New System.Windows.Forms.TextBox()
        Me.txtApplyFatigue = New System.Windows.Forms.TextBox()
        Me.txtRecoverHP = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlSurface.SuspendLayout()
        Me.pnlContents.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.Controls.Add(Me.pnlContents)
        Me.pnlSurface.Controls.Add(Me.lblHeader)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Size = New System.Drawing.Size(151, 177)
        Me.pnlSurface.TabIndex = 5
        '
        'pnlContents
        '
        Me.pnlContents.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContents.Controls.Add(Me.Label27)
        Me.pnlContents.Controls.Add(Me.Label31)
        Me.pnlContents.Controls.Add(Me.btnApply)
        Me.pnlContents.Controls.Add(Me.Label32)
        Me.pnlContents.Controls.Add(Me.txtApplyDamage)
        Me.pnlContents.Controls.Add(Me.txtRecoverFP)
        Me.pnlContents.Controls.Add(Me.txtApplyFatigue)
        Me.pnlContents.Controls.Add(Me.txtRecoverHP)
        Me.pnlContents.Controls.Add(Me.Label29)
        Me.pnlContents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContents.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContents.Location = New System.Drawing.Point(0, 19)
        Me.pnlContents.Name = "pnlContents"
        Me.pnlContents.Size = New System.Drawing.Size(151, 158)
        Me.pnlContents.TabIndex = 6
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(3, 6)
        Me.Label27.Margin = New System.Windows.Forms.Padding(3)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(75, 16)
        Me.Label27.TabIndex = 48
        Me.Label27.Text = "Apply damage"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(3, 90)
        Me.Label31.Margin = New System.Windows.Forms.Padding(3)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(75, 16)
        Me.Label31.TabIndex = 53
        Me.Label31.Text = "Recover FP"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(59, 115)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 35
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(3, 61)
        Me.Label32.Margin = New System.Windows.Forms.Padding(3)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(75, 16)
        Me.Label32.TabIndex = 52
        Me.Label32.Text = "Recover HP"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtApplyDamage
        '
        Me.txtApplyDamage.Location = New System.Drawing.Point(84, 5)
        Me.txtApplyDamage.Name = "txtApplyDamage"
        Me.txtApplyDamage.Size = New System.Drawing.Size(50, 20)
        Me.txtApplyDamage.TabIndex = 44
        Me.txtApplyDamage.Text = "5"
        '
        'txtRecoverFP
        '
        Me.txtRecoverFP.Location = New System.Drawing.Point(84, 89)
        Me.txtRecoverFP.Name = "txtRecoverFP"
        Me.txtRecoverFP.Size = New System.Drawing.Size(50, 20)
        Me.txtRecoverFP.TabIndex = 51
        Me.txtRecoverFP.Text = "5"
        '
        'txtApplyFatigue
        '
        Me.txtApplyFatigue.Location = New System.Drawing.Point(84, 34)
        Me.txtApplyFatigue.Name = "txtApplyFatigue"
        Me.txtApplyFatigue.Size = New System.Drawing.Size(50, 20)
        Me.txtApplyFatigue.TabIndex = 45
        Me.txtApplyFatigue.Text = "5"
        '
        'txtRecoverHP
        '
        Me.txtRecoverHP.Location = New System.Drawing.Point(84, 60)
        Me.txtRecoverHP.Name = "txtRecoverHP"
        Me.txtRecoverHP.Size = New System.Drawing.Size(50, 20)
        Me.txtRecoverHP.TabIndex = 50
        Me.txtRecoverHP.Text = "5"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(3, 35)
        Me.Label29.Margin = New System.Windows.Forms.Padding(3)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(75, 16)
        Me.Label29.TabIndex = 49
        Me.Label29.Text = "Apply fatigue"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblHeader.Size = New System.Drawing.Size(39, 19)
        Me.lblHeader.TabIndex = 55
        Me.lblHeader.Text = "Label1"
        '
        'PartyConsoleAdjustmentsBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleAdjustmentsBlock"
        Me.Size = New System.Drawing.Size(151, 445)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.pnlContents.ResumeLayout(False)
        Me.pnlContents.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtRecoverFP As System.Windows.Forms.TextBox
    Friend WithEvents txtRecoverHP As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtApplyFatigue As System.Windows.Forms.TextBox
    Friend WithEvents txtApplyDamage As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents pnlContents As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label

End Class
