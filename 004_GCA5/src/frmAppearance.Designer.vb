<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAppearance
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
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.lblWeight = New System.Windows.Forms.Label()
        Me.txtWeight = New System.Windows.Forms.TextBox()
        Me.lblAge = New System.Windows.Forms.Label()
        Me.txtAge = New System.Windows.Forms.TextBox()
        Me.lblAppearance = New System.Windows.Forms.Label()
        Me.txtAppearance = New System.Windows.Forms.TextBox()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tblFields.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tblFields
        '
        Me.tblFields.ColumnCount = 2
        Me.tblFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblFields.Controls.Add(Me.lblHeight, 0, 0)
        Me.tblFields.Controls.Add(Me.txtHeight, 1, 0)
        Me.tblFields.Controls.Add(Me.lblWeight, 0, 1)
        Me.tblFields.Controls.Add(Me.txtWeight, 1, 1)
        Me.tblFields.Controls.Add(Me.lblAge, 0, 2)
        Me.tblFields.Controls.Add(Me.txtAge, 1, 2)
        Me.tblFields.Controls.Add(Me.lblAppearance, 0, 3)
        Me.tblFields.Controls.Add(Me.txtAppearance, 1, 3)
        Me.tblFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblFields.Location = New System.Drawing.Point(0, 0)
        Me.tblFields.Name = "tblFields"
        Me.tblFields.Padding = New System.Windows.Forms.Padding(6)
        Me.tblFields.RowCount = 4
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblFields.Size = New System.Drawing.Size(420, 271)
        Me.tblFields.TabIndex = 0
        '
        'lblHeight
        '
        Me.lblHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(9, 12)
        Me.lblHeight.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(39, 17)
        Me.lblHeight.TabIndex = 0
        Me.lblHeight.Text = "Height"
        '
        'txtHeight
        '
        Me.txtHeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHeight.Location = New System.Drawing.Point(86, 9)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(325, 20)
        Me.txtHeight.TabIndex = 1
        '
        'lblWeight
        '
        Me.lblWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblWeight.AutoSize = True
        Me.lblWeight.Location = New System.Drawing.Point(9, 38)
        Me.lblWeight.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblWeight.Name = "lblWeight"
        Me.lblWeight.Size = New System.Drawing.Size(42, 17)
        Me.lblWeight.TabIndex = 2
        Me.lblWeight.Text = "Weight"
        '
        'txtWeight
        '
        Me.txtWeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWeight.Location = New System.Drawing.Point(86, 35)
        Me.txtWeight.Name = "txtWeight"
        Me.txtWeight.Size = New System.Drawing.Size(325, 20)
        Me.txtWeight.TabIndex = 3
        '
        'lblAge
        '
        Me.lblAge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAge.AutoSize = True
        Me.lblAge.Location = New System.Drawing.Point(9, 64)
        Me.lblAge.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblAge.Name = "lblAge"
        Me.lblAge.Size = New System.Drawing.Size(25, 17)
        Me.lblAge.TabIndex = 4
        Me.lblAge.Text = "Age"
        '
        'txtAge
        '
        Me.txtAge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAge.Location = New System.Drawing.Point(86, 61)
        Me.txtAge.Name = "txtAge"
        Me.txtAge.Size = New System.Drawing.Size(325, 20)
        Me.txtAge.TabIndex = 5
        '
        'lblAppearance
        '
        Me.lblAppearance.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAppearance.AutoSize = True
        Me.lblAppearance.Location = New System.Drawing.Point(9, 90)
        Me.lblAppearance.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblAppearance.Name = "lblAppearance"
        Me.lblAppearance.Size = New System.Drawing.Size(71, 17)
        Me.lblAppearance.TabIndex = 6
        Me.lblAppearance.Text = "Appearance"
        '
        'txtAppearance
        '
        Me.txtAppearance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAppearance.Location = New System.Drawing.Point(86, 87)
        Me.txtAppearance.Multiline = True
        Me.txtAppearance.Name = "txtAppearance"
        Me.txtAppearance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAppearance.Size = New System.Drawing.Size(325, 175)
        Me.txtAppearance.TabIndex = 7
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.pnlButtons.Location = New System.Drawing.Point(0, 271)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(420, 29)
        Me.pnlButtons.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(342, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(261, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'frmAppearance
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.tblFields)
        Me.Controls.Add(Me.pnlButtons)
        Me.MinimizeBox = False
        Me.Name = "frmAppearance"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Appearance"
        Me.tblFields.ResumeLayout(False)
        Me.tblFields.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tblFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblWeight As System.Windows.Forms.Label
    Friend WithEvents txtWeight As System.Windows.Forms.TextBox
    Friend WithEvents lblAge As System.Windows.Forms.Label
    Friend WithEvents txtAge As System.Windows.Forms.TextBox
    Friend WithEvents lblAppearance As System.Windows.Forms.Label
    Friend WithEvents txtAppearance As System.Windows.Forms.TextBox
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
