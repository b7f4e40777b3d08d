<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCampaignSettings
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
        Me.tblFields = New System.Windows.Forms.TableLayoutPanel()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblBasePoints = New System.Windows.Forms.Label()
        Me.txtBasePoints = New System.Windows.Forms.TextBox()
        Me.chkDisadLimit = New System.Windows.Forms.CheckBox()
        Me.txtDisadLimit = New System.Windows.Forms.TextBox()
        Me.chkQuirkLimit = New System.Windows.Forms.CheckBox()
        Me.txtQuirkLimit = New System.Windows.Forms.TextBox()
        Me.lblOtherPoints = New System.Windows.Forms.Label()
        Me.txtOtherPoints = New System.Windows.Forms.TextBox()
        Me.lblOtherMoney = New System.Windows.Forms.Label()
        Me.txtOtherMoney = New System.Windows.Forms.TextBox()
        Me.lblTL = New System.Windows.Forms.Label()
        Me.txtTL = New System.Windows.Forms.TextBox()
        Me.lblTotalsCaption = New System.Windows.Forms.Label()
        Me.lblTotals = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tblFields.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tblFields
        '
        Me.tblFields.AutoScroll = True
        Me.tblFields.ColumnCount = 2
        Me.tblFields.Controls.Add(Me.lblName, 0, 0)
        Me.tblFields.Controls.Add(Me.txtName, 1, 0)
        Me.tblFields.Controls.Add(Me.lblBasePoints, 0, 1)
        Me.tblFields.Controls.Add(Me.txtBasePoints, 1, 1)
        Me.tblFields.Controls.Add(Me.chkDisadLimit, 0, 2)
        Me.tblFields.Controls.Add(Me.txtDisadLimit, 1, 2)
        Me.tblFields.Controls.Add(Me.chkQuirkLimit, 0, 3)
        Me.tblFields.Controls.Add(Me.txtQuirkLimit, 1, 3)
        Me.tblFields.Controls.Add(Me.lblOtherPoints, 0, 4)
        Me.tblFields.Controls.Add(Me.txtOtherPoints, 1, 4)
        Me.tblFields.Controls.Add(Me.lblOtherMoney, 0, 5)
        Me.tblFields.Controls.Add(Me.txtOtherMoney, 1, 5)
        Me.tblFields.Controls.Add(Me.lblTL, 0, 6)
        Me.tblFields.Controls.Add(Me.txtTL, 1, 6)
        Me.tblFields.Controls.Add(Me.lblTotalsCaption, 0, 7)
        Me.tblFields.Controls.Add(Me.lblTotals, 1, 7)
        Me.tblFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblFields.Location = New System.Drawing.Point(0, 0)
        Me.tblFields.Name = "tblFields"
        Me.tblFields.Padding = New System.Windows.Forms.Padding(6)
        Me.tblFields.RowCount = 8
        Me.tblFields.Size = New System.Drawing.Size(400, 301)
        Me.tblFields.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(9, 12)
        Me.lblName.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(95, 17)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Campaign name"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(147, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(220, 20)
        Me.txtName.TabIndex = 1
        '
        'lblBasePoints
        '
        Me.lblBasePoints.AutoSize = True
        Me.lblBasePoints.Location = New System.Drawing.Point(9, 38)
        Me.lblBasePoints.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblBasePoints.Name = "lblBasePoints"
        Me.lblBasePoints.Size = New System.Drawing.Size(68, 17)
        Me.lblBasePoints.TabIndex = 2
        Me.lblBasePoints.Text = "Base points"
        '
        'txtBasePoints
        '
        Me.txtBasePoints.Location = New System.Drawing.Point(147, 35)
        Me.txtBasePoints.Name = "txtBasePoints"
        Me.txtBasePoints.Size = New System.Drawing.Size(80, 20)
        Me.txtBasePoints.TabIndex = 3
        '
        'chkDisadLimit
        '
        Me.chkDisadLimit.AutoSize = True
        Me.chkDisadLimit.Location = New System.Drawing.Point(9, 64)
        Me.chkDisadLimit.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.chkDisadLimit.Name = "chkDisadLimit"
        Me.chkDisadLimit.Size = New System.Drawing.Size(132, 18)
        Me.chkDisadLimit.TabIndex = 4
        Me.chkDisadLimit.Text = "Disadvantage limit"
        '
        'txtDisadLimit
        '
        Me.txtDisadLimit.Location = New System.Drawing.Point(147, 61)
        Me.txtDisadLimit.Name = "txtDisadLimit"
        Me.txtDisadLimit.Size = New System.Drawing.Size(80, 20)
        Me.txtDisadLimit.TabIndex = 5
        '
        'chkQuirkLimit
        '
        Me.chkQuirkLimit.AutoSize = True
        Me.chkQuirkLimit.Location = New System.Drawing.Point(9, 91)
        Me.chkQuirkLimit.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.chkQuirkLimit.Name = "chkQuirkLimit"
        Me.chkQuirkLimit.Size = New System.Drawing.Size(86, 18)
        Me.chkQuirkLimit.TabIndex = 6
        Me.chkQuirkLimit.Text = "Quirk limit"
        '
        'txtQuirkLimit
        '
        Me.txtQuirkLimit.Location = New System.Drawing.Point(147, 88)
        Me.txtQuirkLimit.Name = "txtQuirkLimit"
        Me.txtQuirkLimit.Size = New System.Drawing.Size(80, 20)
        Me.txtQuirkLimit.TabIndex = 7
        '
        'lblOtherPoints
        '
        Me.lblOtherPoints.AutoSize = True
        Me.lblOtherPoints.Location = New System.Drawing.Point(9, 118)
        Me.lblOtherPoints.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblOtherPoints.Name = "lblOtherPoints"
        Me.lblOtherPoints.Size = New System.Drawing.Size(72, 17)
        Me.lblOtherPoints.TabIndex = 8
        Me.lblOtherPoints.Text = "Other points"
        '
        'txtOtherPoints
        '
        Me.txtOtherPoints.Location = New System.Drawing.Point(147, 115)
        Me.txtOtherPoints.Name = "txtOtherPoints"
        Me.txtOtherPoints.Size = New System.Drawing.Size(80, 20)
        Me.txtOtherPoints.TabIndex = 9
        '
        'lblOtherMoney
        '
        Me.lblOtherMoney.AutoSize = True
        Me.lblOtherMoney.Location = New System.Drawing.Point(9, 144)
        Me.lblOtherMoney.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblOtherMoney.Name = "lblOtherMoney"
        Me.lblOtherMoney.Size = New System.Drawing.Size(77, 17)
        Me.lblOtherMoney.TabIndex = 10
        Me.lblOtherMoney.Text = "Other money"
        '
        'txtOtherMoney
        '
        Me.txtOtherMoney.Location = New System.Drawing.Point(147, 141)
        Me.txtOtherMoney.Name = "txtOtherMoney"
        Me.txtOtherMoney.Size = New System.Drawing.Size(80, 20)
        Me.txtOtherMoney.TabIndex = 11
        '
        'lblTL
        '
        Me.lblTL.AutoSize = True
        Me.lblTL.Location = New System.Drawing.Point(9, 170)
        Me.lblTL.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblTL.Name = "lblTL"
        Me.lblTL.Size = New System.Drawing.Size(59, 17)
        Me.lblTL.TabIndex = 12
        Me.lblTL.Text = "Tech level"
        '
        'txtTL
        '
        Me.txtTL.Location = New System.Drawing.Point(147, 167)
        Me.txtTL.Name = "txtTL"
        Me.txtTL.Size = New System.Drawing.Size(80, 20)
        Me.txtTL.TabIndex = 13
        '
        'lblTotalsCaption
        '
        Me.lblTotalsCaption.AutoSize = True
        Me.lblTotalsCaption.Location = New System.Drawing.Point(9, 196)
        Me.lblTotalsCaption.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblTotalsCaption.Name = "lblTotalsCaption"
        Me.lblTotalsCaption.Size = New System.Drawing.Size(0, 16)
        Me.lblTotalsCaption.TabIndex = 14
        '
        'lblTotals
        '
        Me.lblTotals.AutoSize = True
        Me.lblTotals.Location = New System.Drawing.Point(147, 190)
        Me.lblTotals.Name = "lblTotals"
        Me.lblTotals.Size = New System.Drawing.Size(0, 16)
        Me.lblTotals.TabIndex = 15
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.pnlButtons.Location = New System.Drawing.Point(0, 301)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(400, 29)
        Me.pnlButtons.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(322, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(241, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'frmCampaignSettings
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(400, 330)
        Me.Controls.Add(Me.tblFields)
        Me.Controls.Add(Me.pnlButtons)
        Me.MinimizeBox = False
        Me.Name = "frmCampaignSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Campaign Settings"
        Me.tblFields.ResumeLayout(False)
        Me.tblFields.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tblFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblBasePoints As System.Windows.Forms.Label
    Friend WithEvents txtBasePoints As System.Windows.Forms.TextBox
    Friend WithEvents chkDisadLimit As System.Windows.Forms.CheckBox
    Friend WithEvents txtDisadLimit As System.Windows.Forms.TextBox
    Friend WithEvents chkQuirkLimit As System.Windows.Forms.CheckBox
    Friend WithEvents txtQuirkLimit As System.Windows.Forms.TextBox
    Friend WithEvents lblOtherPoints As System.Windows.Forms.Label
    Friend WithEvents txtOtherPoints As System.Windows.Forms.TextBox
    Friend WithEvents lblOtherMoney As System.Windows.Forms.Label
    Friend WithEvents txtOtherMoney As System.Windows.Forms.TextBox
    Friend WithEvents lblTL As System.Windows.Forms.Label
    Friend WithEvents txtTL As System.Windows.Forms.TextBox
    Friend WithEvents lblTotalsCaption As System.Windows.Forms.Label
    Friend WithEvents lblTotals As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
