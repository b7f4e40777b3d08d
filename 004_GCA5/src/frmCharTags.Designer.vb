<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCharTags
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.colTagName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTagValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gridTags = New System.Windows.Forms.DataGridView()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.gridTags, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'colTagName
        '
        Me.colTagName.FillWeight = 35.0!
        Me.colTagName.HeaderText = "Tag"
        Me.colTagName.Name = "TagName"
        '
        'colTagValue
        '
        Me.colTagValue.HeaderText = "Value"
        Me.colTagValue.Name = "TagValue"
        '
        'gridTags
        '
        Me.gridTags.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.gridTags.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTagName, Me.colTagValue})
        Me.gridTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridTags.Location = New System.Drawing.Point(0, 0)
        Me.gridTags.Name = "gridTags"
        Me.gridTags.RowHeadersWidth = 24
        Me.gridTags.Size = New System.Drawing.Size(520, 311)
        Me.gridTags.TabIndex = 0
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.pnlButtons.Location = New System.Drawing.Point(0, 311)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(520, 29)
        Me.pnlButtons.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(442, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(361, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'frmCharTags
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(520, 340)
        Me.Controls.Add(Me.gridTags)
        Me.Controls.Add(Me.pnlButtons)
        Me.MinimizeBox = False
        Me.Name = "frmCharTags"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Character Tags"
        CType(Me.gridTags, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents colTagName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTagValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gridTags As System.Windows.Forms.DataGridView
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
