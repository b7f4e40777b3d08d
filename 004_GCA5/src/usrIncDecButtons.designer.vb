<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrIncDecButtons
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
        Me.pnlCharTools = New System.Windows.Forms.Panel
        Me.btnDecrement = New System.Windows.Forms.Button
        Me.btnIncrement = New System.Windows.Forms.Button
        Me.pnlCharTools.SuspendLayout()
        Me.SuspendLayout()
        'pnlCharTools
        Me.pnlCharTools.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlCharTools.Controls.Add(Me.btnDecrement)
        Me.pnlCharTools.Controls.Add(Me.btnIncrement)
        Me.pnlCharTools.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCharTools.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharTools.Name = "pnlCharTools"
        Me.pnlCharTools.Size = New System.Drawing.Size(346, 26)
        Me.pnlCharTools.TabIndex = 61
        'btnDecrement
        Me.btnDecrement.AccessibleDescription = ""
        Me.btnDecrement.AccessibleName = "Decrease Value"
        Me.btnDecrement.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDecrement.Image = My.Resources.Resources.alpha_16_minus
        Me.btnDecrement.Location = New System.Drawing.Point(296, 0)
        Me.btnDecrement.Name = "btnDecrement"
        Me.btnDecrement.Size = New System.Drawing.Size(25, 26)
        Me.btnDecrement.TabIndex = 0
        Me.btnDecrement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDecrement.UseVisualStyleBackColor = True
        'btnIncrement
        Me.btnIncrement.AccessibleDescription = ""
        Me.btnIncrement.AccessibleName = "Increase Value"
        Me.btnIncrement.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnIncrement.Image = My.Resources.Resources.alpha_16_plus
        Me.btnIncrement.Location = New System.Drawing.Point(321, 0)
        Me.btnIncrement.Name = "btnIncrement"
        Me.btnIncrement.Size = New System.Drawing.Size(25, 26)
        Me.btnIncrement.TabIndex = 1
        Me.btnIncrement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnIncrement.UseVisualStyleBackColor = True
        'usrIncDecButtons
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.pnlCharTools)
        Me.Name = "usrIncDecButtons"
        Me.Size = New System.Drawing.Size(346, 66)
        Me.pnlCharTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCharTools As System.Windows.Forms.Panel
    Friend WithEvents btnDecrement As System.Windows.Forms.Button
    Friend WithEvents btnIncrement As System.Windows.Forms.Button

End Class
