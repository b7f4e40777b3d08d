<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.rtfLog = New System.Windows.Forms.RichTextBox
        Me.pnlPackages = New System.Windows.Forms.FlowLayoutPanel
        Me.pnlInfoText = New System.Windows.Forms.Panel
        Me.btnOkay = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.pnlOptional = New System.Windows.Forms.FlowLayoutPanel
        Me.pnlTestingUI = New System.Windows.Forms.Panel
        Me.pnlWaiting = New System.Windows.Forms.Panel
        Me.lblWait = New System.Windows.Forms.Label
        Me.lblProgressBar = New System.Windows.Forms.Label
        Me.progressBar = New System.Windows.Forms.ProgressBar
        Me.lblCounter = New PackageUpdater.MiserAutoHeightLabel
        Me.lblUpdateOrNot = New PackageUpdater.MiserAutoHeightLabel
        Me.btnExit = New System.Windows.Forms.Button
        Me.pnlInfoText.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlTestingUI.SuspendLayout()
        Me.pnlWaiting.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtfLog
        '
        Me.rtfLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfLog.Location = New System.Drawing.Point(0, 0)
        Me.rtfLog.Name = "rtfLog"
        Me.rtfLog.Size = New System.Drawing.Size(560, 84)
        Me.rtfLog.TabIndex = 1
        Me.rtfLog.Text = ""
        '
        'pnlPackages
        '
        Me.pnlPackages.AutoScroll = True
        Me.pnlPackages.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlPackages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPackages.Location = New System.Drawing.Point(3, 3)
        Me.pnlPackages.Name = "pnlPackages"
        Me.pnlPackages.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlPackages.Size = New System.Drawing.Size(546, 293)
        Me.pnlPackages.TabIndex = 2
        '
        'pnlInfoText
        '
        Me.pnlInfoText.AutoSize = True
        Me.pnlInfoText.Controls.Add(Me.lblCounter)
        Me.pnlInfoText.Controls.Add(Me.lblUpdateOrNot)
        Me.pnlInfoText.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInfoText.Location = New System.Drawing.Point(0, 64)
        Me.pnlInfoText.Name = "pnlInfoText"
        Me.pnlInfoText.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.pnlInfoText.Size = New System.Drawing.Size(560, 35)
        Me.pnlInfoText.TabIndex = 1
        '
        'btnOkay
        '
        Me.btnOkay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOkay.Location = New System.Drawing.Point(364, 526)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.Size = New System.Drawing.Size(101, 23)
        Me.btnOkay.TabIndex = 2
        Me.btnOkay.Text = "&OK"
        Me.btnOkay.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(471, 526)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.TabControl1)
        Me.pnlContent.Controls.Add(Me.pnlTestingUI)
        Me.pnlContent.Controls.Add(Me.pnlInfoText)
        Me.pnlContent.Controls.Add(Me.pnlWaiting)
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(12, 12)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(560, 508)
        Me.pnlContent.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 99)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(560, 325)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlPackages)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(552, 299)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Updates"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlOptional)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(552, 299)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Optional Packages"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlOptional
        '
        Me.pnlOptional.AutoScroll = True
        Me.pnlOptional.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlOptional.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOptional.Location = New System.Drawing.Point(3, 3)
        Me.pnlOptional.Name = "pnlOptional"
        Me.pnlOptional.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlOptional.Size = New System.Drawing.Size(546, 293)
        Me.pnlOptional.TabIndex = 4
        '
        'pnlTestingUI
        '
        Me.pnlTestingUI.Controls.Add(Me.rtfLog)
        Me.pnlTestingUI.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTestingUI.Location = New System.Drawing.Point(0, 424)
        Me.pnlTestingUI.Name = "pnlTestingUI"
        Me.pnlTestingUI.Size = New System.Drawing.Size(560, 84)
        Me.pnlTestingUI.TabIndex = 3
        '
        'pnlWaiting
        '
        Me.pnlWaiting.BackColor = System.Drawing.Color.MistyRose
        Me.pnlWaiting.Controls.Add(Me.lblWait)
        Me.pnlWaiting.Controls.Add(Me.lblProgressBar)
        Me.pnlWaiting.Controls.Add(Me.progressBar)
        Me.pnlWaiting.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWaiting.ForeColor = System.Drawing.Color.Black
        Me.pnlWaiting.Location = New System.Drawing.Point(0, 0)
        Me.pnlWaiting.Name = "pnlWaiting"
        Me.pnlWaiting.Size = New System.Drawing.Size(560, 64)
        Me.pnlWaiting.TabIndex = 0
        Me.pnlWaiting.Visible = False
        '
        'lblWait
        '
        Me.lblWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWait.Location = New System.Drawing.Point(0, 0)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(560, 27)
        Me.lblWait.TabIndex = 1
        Me.lblWait.Text = "Please wait for the other process to complete...."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgressBar
        '
        Me.lblProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblProgressBar.Location = New System.Drawing.Point(0, 27)
        Me.lblProgressBar.Name = "lblProgressBar"
        Me.lblProgressBar.Size = New System.Drawing.Size(560, 15)
        Me.lblProgressBar.TabIndex = 7
        Me.lblProgressBar.Text = "Working...."
        '
        'progressBar
        '
        Me.progressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.progressBar.Location = New System.Drawing.Point(0, 42)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(560, 22)
        Me.progressBar.TabIndex = 6
        '
        'lblCounter
        '
        Me.lblCounter.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCounter.Location = New System.Drawing.Point(3, 16)
        Me.lblCounter.Name = "lblCounter"
        Me.lblCounter.Size = New System.Drawing.Size(554, 13)
        Me.lblCounter.TabIndex = 1
        Me.lblCounter.Text = "There are 0 required updates."
        '
        'lblUpdateOrNot
        '
        Me.lblUpdateOrNot.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUpdateOrNot.Location = New System.Drawing.Point(3, 3)
        Me.lblUpdateOrNot.Name = "lblUpdateOrNot"
        Me.lblUpdateOrNot.Size = New System.Drawing.Size(554, 13)
        Me.lblUpdateOrNot.TabIndex = 0
        Me.lblUpdateOrNot.Text = "There are no updates."
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(12, 526)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(101, 23)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "E&xit to desktop"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 561)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOkay)
        Me.Controls.Add(Me.pnlContent)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Package Updater"
        Me.pnlInfoText.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.pnlTestingUI.ResumeLayout(False)
        Me.pnlWaiting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtfLog As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlPackages As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlInfoText As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents lblCounter As MiserAutoHeightLabel
    Friend WithEvents lblUpdateOrNot As MiserAutoHeightLabel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlTestingUI As System.Windows.Forms.Panel
    Friend WithEvents pnlWaiting As System.Windows.Forms.Panel
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressBar As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlOptional As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnExit As System.Windows.Forms.Button

End Class
