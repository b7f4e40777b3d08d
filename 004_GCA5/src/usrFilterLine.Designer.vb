<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrFilterLine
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
        Me.cmbTag = New System.Windows.Forms.ComboBox
        Me.cmbComparison = New System.Windows.Forms.ComboBox
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.pnlHeaders = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlFilter.SuspendLayout()
        Me.pnlHeaders.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbTag
        '
        Me.cmbTag.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbTag.FormattingEnabled = True
        Me.cmbTag.Location = New System.Drawing.Point(3, 0)
        Me.cmbTag.Name = "cmbTag"
        Me.cmbTag.Size = New System.Drawing.Size(165, 21)
        Me.cmbTag.TabIndex = 0
        '
        'cmbComparison
        '
        Me.cmbComparison.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbComparison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComparison.FormattingEnabled = True
        Me.cmbComparison.Location = New System.Drawing.Point(168, 0)
        Me.cmbComparison.Name = "cmbComparison"
        Me.cmbComparison.Size = New System.Drawing.Size(165, 21)
        Me.cmbComparison.TabIndex = 1
        '
        'txtValue
        '
        Me.txtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtValue.Location = New System.Drawing.Point(333, 0)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(165, 20)
        Me.txtValue.TabIndex = 2
        '
        'pnlFilter
        '
        Me.pnlFilter.Controls.Add(Me.txtValue)
        Me.pnlFilter.Controls.Add(Me.cmbComparison)
        Me.pnlFilter.Controls.Add(Me.cmbTag)
        Me.pnlFilter.Controls.Add(Me.btnDelete)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilter.Location = New System.Drawing.Point(0, 18)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlFilter.Size = New System.Drawing.Size(526, 22)
        Me.pnlFilter.TabIndex = 3
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDelete.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDelete.Location = New System.Drawing.Point(498, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(25, 22)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'pnlHeaders
        '
        Me.pnlHeaders.Controls.Add(Me.Label3)
        Me.pnlHeaders.Controls.Add(Me.Label2)
        Me.pnlHeaders.Controls.Add(Me.Label1)
        Me.pnlHeaders.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeaders.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeaders.Name = "pnlHeaders"
        Me.pnlHeaders.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlHeaders.Size = New System.Drawing.Size(526, 18)
        Me.pnlHeaders.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(333, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(190, 18)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Value"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(168, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Comparison"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(165, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tag"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'usrFilterLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlFilter)
        Me.Controls.Add(Me.pnlHeaders)
        Me.Name = "usrFilterLine"
        Me.Size = New System.Drawing.Size(526, 63)
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.pnlHeaders.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbTag As System.Windows.Forms.ComboBox
    Friend WithEvents cmbComparison As System.Windows.Forms.ComboBox
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents pnlHeaders As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button

End Class
