<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCampaignLog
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
        Me.colEntryDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCampaignDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCaption = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCharPoints = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCharMoney = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNotes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gridLog = New System.Windows.Forms.DataGridView()
        Me.lblTotals = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.gridLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'colEntryDate
        '
        Me.colEntryDate.HeaderText = "Entry Date"
        Me.colEntryDate.Name = "EntryDate"
        '
        'colCampaignDate
        '
        Me.colCampaignDate.HeaderText = "Campaign Date"
        Me.colCampaignDate.Name = "CampaignDate"
        '
        'colCaption
        '
        Me.colCaption.HeaderText = "Caption"
        Me.colCaption.Name = "Caption"
        '
        'colCharPoints
        '
        Me.colCharPoints.HeaderText = "Points"
        Me.colCharPoints.Name = "CharPoints"
        '
        'colCharMoney
        '
        Me.colCharMoney.HeaderText = "Money"
        Me.colCharMoney.Name = "CharMoney"
        '
        'colNotes
        '
        Me.colNotes.HeaderText = "Notes"
        Me.colNotes.Name = "Notes"
        '
        'gridLog
        '
        Me.gridLog.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.gridLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colEntryDate, Me.colCampaignDate, Me.colCaption, Me.colCharPoints, Me.colCharMoney, Me.colNotes})
        Me.gridLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridLog.Location = New System.Drawing.Point(0, 0)
        Me.gridLog.Name = "gridLog"
        Me.gridLog.RowHeadersWidth = 24
        Me.gridLog.Size = New System.Drawing.Size(700, 327)
        Me.gridLog.TabIndex = 0
        '
        'lblTotals
        '
        Me.lblTotals.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblTotals.Location = New System.Drawing.Point(0, 327)
        Me.lblTotals.Name = "lblTotals"
        Me.lblTotals.Size = New System.Drawing.Size(700, 24)
        Me.lblTotals.TabIndex = 1
        Me.lblTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.pnlButtons.Location = New System.Drawing.Point(0, 351)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(700, 29)
        Me.pnlButtons.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(622, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(541, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'frmCampaignLog
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(700, 380)
        Me.Controls.Add(Me.gridLog)
        Me.Controls.Add(Me.lblTotals)
        Me.Controls.Add(Me.pnlButtons)
        Me.MinimizeBox = False
        Me.Name = "frmCampaignLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Campaign Log"
        CType(Me.gridLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents colEntryDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCampaignDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCaption As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCharPoints As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCharMoney As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNotes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gridLog As System.Windows.Forms.DataGridView
    Friend WithEvents lblTotals As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
