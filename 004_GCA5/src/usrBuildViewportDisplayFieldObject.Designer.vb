<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrBuildViewportDisplayFieldObject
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
        Me.chkBox = New System.Windows.Forms.CheckBox
        Me.cmbColumn = New System.Windows.Forms.ComboBox
        Me.cmbAlignment = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkBox
        '
        Me.chkBox.Image = My.Resources.Resources.list_btn_16_minus
        Me.chkBox.Location = New System.Drawing.Point(3, 0)
        Me.chkBox.Name = "chkBox"
        Me.chkBox.Size = New System.Drawing.Size(36, 26)
        Me.chkBox.TabIndex = 6
        Me.chkBox.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.chkBox.UseVisualStyleBackColor = True
        '
        'cmbColumn
        '
        Me.cmbColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumn.FormattingEnabled = True
        Me.cmbColumn.Location = New System.Drawing.Point(103, 3)
        Me.cmbColumn.Name = "cmbColumn"
        Me.cmbColumn.Size = New System.Drawing.Size(44, 21)
        Me.cmbColumn.TabIndex = 7
        '
        'cmbAlignment
        '
        Me.cmbAlignment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlignment.FormattingEnabled = True
        Me.cmbAlignment.Items.AddRange(New Object() {"inside column, left side", "outside column, left side", "inside column, right side", "outside column, right side"})
        Me.cmbAlignment.Location = New System.Drawing.Point(153, 3)
        Me.cmbAlignment.Name = "cmbAlignment"
        Me.cmbAlignment.Size = New System.Drawing.Size(203, 21)
        Me.cmbAlignment.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "in column"
        '
        'usrBuildViewportDisplayFieldObject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbAlignment)
        Me.Controls.Add(Me.cmbColumn)
        Me.Controls.Add(Me.chkBox)
        Me.Name = "usrBuildViewportDisplayFieldObject"
        Me.Size = New System.Drawing.Size(364, 32)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkBox As System.Windows.Forms.CheckBox
    Friend WithEvents cmbColumn As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
