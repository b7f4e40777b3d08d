<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxMoveInfo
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
        Me.cmbLoadouts = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cmbLoadouts
        '
        Me.cmbLoadouts.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbLoadouts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoadouts.FormattingEnabled = True
        Me.cmbLoadouts.Location = New System.Drawing.Point(0, 0)
        Me.cmbLoadouts.Name = "cmbLoadouts"
        Me.cmbLoadouts.Size = New System.Drawing.Size(121, 21)
        Me.cmbLoadouts.TabIndex = 0
        '
        'BoxMoveInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbLoadouts)
        Me.Name = "BoxMoveInfo"
        Me.Size = New System.Drawing.Size(300, 246)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbLoadouts As System.Windows.Forms.ComboBox

End Class
