<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDuplicatePartyCard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDuplicatePartyCard))
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkClearHistory = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.radInsertAfter = New System.Windows.Forms.RadioButton
        Me.radInsertAtFront = New System.Windows.Forms.RadioButton
        Me.radInsertAtBack = New System.Windows.Forms.RadioButton
        Me.C1SuperLabel1 = New C1.Win.C1SuperTooltip.C1SuperLabel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmbName = New System.Windows.Forms.ComboBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.numDupeCount = New System.Windows.Forms.NumericUpDown
        Me.trackDupeCount = New System.Windows.Forms.TrackBar
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.numDupeCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackDupeCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name these duplicates"
        '
        'chkClearHistory
        '
        Me.chkClearHistory.AutoSize = True
        Me.chkClearHistory.Location = New System.Drawing.Point(6, 22)
        Me.chkClearHistory.Name = "chkClearHistory"
        Me.chkClearHistory.Size = New System.Drawing.Size(83, 17)
        Me.chkClearHistory.TabIndex = 6
        Me.chkClearHistory.Text = "Clear history"
        Me.chkClearHistory.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 406)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(116, 406)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.C1SuperLabel1)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(12, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(260, 392)
        Me.Panel1.TabIndex = 9
        '
        'Panel5
        '
        Me.Panel5.AutoSize = True
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me.chkClearHistory)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 343)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(254, 42)
        Me.Panel5.TabIndex = 24
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Keep history information?"
        '
        'Panel4
        '
        Me.Panel4.AutoSize = True
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.radInsertAfter)
        Me.Panel4.Controls.Add(Me.radInsertAtFront)
        Me.Panel4.Controls.Add(Me.radInsertAtBack)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 255)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(254, 88)
        Me.Panel4.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(163, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Where should the duplicates go?"
        '
        'radInsertAfter
        '
        Me.radInsertAfter.AutoSize = True
        Me.radInsertAfter.Location = New System.Drawing.Point(6, 22)
        Me.radInsertAfter.Name = "radInsertAfter"
        Me.radInsertAfter.Size = New System.Drawing.Size(111, 17)
        Me.radInsertAfter.TabIndex = 10
        Me.radInsertAfter.TabStop = True
        Me.radInsertAfter.Text = "Insert after original"
        Me.radInsertAfter.UseVisualStyleBackColor = True
        '
        'radInsertAtFront
        '
        Me.radInsertAtFront.AutoSize = True
        Me.radInsertAtFront.Location = New System.Drawing.Point(6, 45)
        Me.radInsertAtFront.Name = "radInsertAtFront"
        Me.radInsertAtFront.Size = New System.Drawing.Size(87, 17)
        Me.radInsertAtFront.TabIndex = 11
        Me.radInsertAtFront.TabStop = True
        Me.radInsertAtFront.Text = "Insert at front"
        Me.radInsertAtFront.UseVisualStyleBackColor = True
        '
        'radInsertAtBack
        '
        Me.radInsertAtBack.AutoSize = True
        Me.radInsertAtBack.Location = New System.Drawing.Point(6, 68)
        Me.radInsertAtBack.Name = "radInsertAtBack"
        Me.radInsertAtBack.Size = New System.Drawing.Size(90, 17)
        Me.radInsertAtBack.TabIndex = 12
        Me.radInsertAtBack.TabStop = True
        Me.radInsertAtBack.Text = "Insert at back"
        Me.radInsertAtBack.UseVisualStyleBackColor = True
        '
        'C1SuperLabel1
        '
        Me.C1SuperLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1SuperLabel1.Location = New System.Drawing.Point(3, 91)
        Me.C1SuperLabel1.Name = "C1SuperLabel1"
        Me.C1SuperLabel1.Size = New System.Drawing.Size(254, 164)
        Me.C1SuperLabel1.TabIndex = 20
        Me.C1SuperLabel1.Text = resources.GetString("C1SuperLabel1.Text")
        Me.C1SuperLabel1.UseMnemonic = True
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.cmbName)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 45)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(254, 46)
        Me.Panel3.TabIndex = 22
        '
        'cmbName
        '
        Me.cmbName.FormattingEnabled = True
        Me.cmbName.Location = New System.Drawing.Point(6, 22)
        Me.cmbName.Name = "cmbName"
        Me.cmbName.Size = New System.Drawing.Size(245, 21)
        Me.cmbName.TabIndex = 19
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.numDupeCount)
        Me.Panel2.Controls.Add(Me.trackDupeCount)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(254, 42)
        Me.Panel2.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 3)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(107, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Number of duplicates"
        '
        'numDupeCount
        '
        Me.numDupeCount.Location = New System.Drawing.Point(6, 19)
        Me.numDupeCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numDupeCount.Name = "numDupeCount"
        Me.numDupeCount.Size = New System.Drawing.Size(46, 20)
        Me.numDupeCount.TabIndex = 16
        Me.numDupeCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'trackDupeCount
        '
        Me.trackDupeCount.AutoSize = False
        Me.trackDupeCount.Location = New System.Drawing.Point(58, 19)
        Me.trackDupeCount.Name = "trackDupeCount"
        Me.trackDupeCount.Size = New System.Drawing.Size(193, 20)
        Me.trackDupeCount.TabIndex = 17
        Me.trackDupeCount.Value = 1
        '
        'frmDuplicatePartyCard
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(284, 441)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDuplicatePartyCard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Duplicate Card"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.numDupeCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackDupeCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkClearHistory As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents radInsertAtBack As System.Windows.Forms.RadioButton
    Friend WithEvents radInsertAtFront As System.Windows.Forms.RadioButton
    Friend WithEvents radInsertAfter As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents trackDupeCount As System.Windows.Forms.TrackBar
    Friend WithEvents numDupeCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbName As System.Windows.Forms.ComboBox
    Friend WithEvents C1SuperLabel1 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
End Class
