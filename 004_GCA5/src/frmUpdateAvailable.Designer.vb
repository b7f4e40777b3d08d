<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateAvailable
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateAvailable))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rtfText = New System.Windows.Forms.RichTextBox()
        Me.lblQuestion = New GCA5.MiserWarningLabel()
        Me.lblExplainer = New GCA5.MiserWarningLabel()
        Me.lblTitle = New GCA5.MiserWarningLabel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkNoRestart = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.lblQuestion)
        Me.Panel1.Controls.Add(Me.lblExplainer)
        Me.Panel1.Controls.Add(Me.lblTitle)
        Me.Panel1.Controls.Add(Me.chkNoRestart)
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(361, 311)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rtfText)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 108)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(27, 3, 3, 3)
        Me.Panel2.Size = New System.Drawing.Size(355, 177)
        Me.Panel2.TabIndex = 5
        '
        'rtfText
        '
        Me.rtfText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfText.Location = New System.Drawing.Point(27, 3)
        Me.rtfText.Name = "rtfText"
        Me.rtfText.ReadOnly = True
        Me.rtfText.Size = New System.Drawing.Size(325, 171)
        Me.rtfText.TabIndex = 0
        Me.rtfText.Text = ""
        '
        'lblQuestion
        '
        Me.lblQuestion.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblQuestion.Image = My.Resources.Resources.alpha_24_blank
        Me.lblQuestion.Location = New System.Drawing.Point(3, 78)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Padding = New System.Windows.Forms.Padding(3)
        Me.lblQuestion.ScaleImage = False
        Me.lblQuestion.Size = New System.Drawing.Size(355, 30)
        Me.lblQuestion.TabIndex = 4
        Me.lblQuestion.Text = "Download it now?"
        '
        'lblExplainer
        '
        Me.lblExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblExplainer.Image = My.Resources.Resources.alpha_24_blank
        Me.lblExplainer.Location = New System.Drawing.Point(3, 33)
        Me.lblExplainer.Name = "lblExplainer"
        Me.lblExplainer.Padding = New System.Windows.Forms.Padding(3)
        Me.lblExplainer.ScaleImage = False
        Me.lblExplainer.Size = New System.Drawing.Size(355, 45)
        Me.lblExplainer.TabIndex = 3
        Me.lblExplainer.Text = "GCA will need to close to install any updates. If you're not ready for GCA to cl" & _
    "ose, click 'No' now, and check for updates again when it is more convenient."
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Image = My.Resources.Resources.alpha_24_information
        Me.lblTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Padding = New System.Windows.Forms.Padding(3)
        Me.lblTitle.ScaleImage = False
        Me.lblTitle.Size = New System.Drawing.Size(355, 30)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "There is a new version available!"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(298, 329)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&No"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnOK.Location = New System.Drawing.Point(217, 329)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&Yes"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkNoRestart
        '
        Me.chkNoRestart.AutoSize = True
        Me.chkNoRestart.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.chkNoRestart.Location = New System.Drawing.Point(3, 285)
        Me.chkNoRestart.Name = "chkNoRestart"
        Me.chkNoRestart.Padding = New System.Windows.Forms.Padding(27, 3, 3, 3)
        Me.chkNoRestart.Size = New System.Drawing.Size(355, 23)
        Me.chkNoRestart.TabIndex = 6
        Me.chkNoRestart.Text = "Do not restart GCA after the update completes."
        Me.chkNoRestart.UseVisualStyleBackColor = True
        '
        'frmUpdateAvailable
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(385, 364)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdateAvailable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Update"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblTitle As MiserWarningLabel
    Friend WithEvents lblExplainer As MiserWarningLabel
    Friend WithEvents lblQuestion As MiserWarningLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rtfText As System.Windows.Forms.RichTextBox
    Friend WithEvents chkNoRestart As System.Windows.Forms.CheckBox
End Class
