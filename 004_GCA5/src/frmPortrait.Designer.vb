<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPortrait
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPortrait))
        Me.picPicture = New System.Windows.Forms.PictureBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnNone = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlContentArea = New System.Windows.Forms.Panel()
        Me.pnlInnerContent = New System.Windows.Forms.Panel()
        Me.lblCaption = New GCA5.MiserAutoHeightLabel()
        Me.pnlWarningContainer = New System.Windows.Forms.Panel()
        Me.pnlWarningArea = New System.Windows.Forms.Panel()
        Me.lblWarning = New System.Windows.Forms.Label()
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.pnlContentArea.SuspendLayout()
        Me.pnlInnerContent.SuspendLayout()
        Me.pnlWarningContainer.SuspendLayout()
        Me.pnlWarningArea.SuspendLayout()
        Me.SuspendLayout()
        '
        'picPicture
        '
        Me.picPicture.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.picPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picPicture.Location = New System.Drawing.Point(0, 0)
        Me.picPicture.Name = "picPicture"
        Me.picPicture.Size = New System.Drawing.Size(340, 211)
        Me.picPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPicture.TabIndex = 0
        Me.picPicture.TabStop = False
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.Controls.Add(Me.btnNone)
        Me.pnlButtons.Controls.Add(Me.btnLoad)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 302)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(364, 40)
        Me.pnlButtons.TabIndex = 2
        '
        'btnNone
        '
        Me.btnNone.Location = New System.Drawing.Point(93, 6)
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(75, 23)
        Me.btnNone.TabIndex = 4
        Me.btnNone.Text = "&None"
        Me.btnNone.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(12, 6)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnLoad.TabIndex = 3
        Me.btnLoad.Text = "&Load"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(274, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(193, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlContentArea
        '
        Me.pnlContentArea.Controls.Add(Me.pnlInnerContent)
        Me.pnlContentArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContentArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlContentArea.Name = "pnlContentArea"
        Me.pnlContentArea.Size = New System.Drawing.Size(364, 248)
        Me.pnlContentArea.TabIndex = 7
        '
        'pnlInnerContent
        '
        Me.pnlInnerContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInnerContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlInnerContent.Controls.Add(Me.picPicture)
        Me.pnlInnerContent.Controls.Add(Me.lblCaption)
        Me.pnlInnerContent.Location = New System.Drawing.Point(12, 12)
        Me.pnlInnerContent.Name = "pnlInnerContent"
        Me.pnlInnerContent.Size = New System.Drawing.Size(340, 230)
        Me.pnlInnerContent.TabIndex = 7
        '
        'lblCaption
        '
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCaption.Location = New System.Drawing.Point(0, 211)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblCaption.Size = New System.Drawing.Size(340, 19)
        Me.lblCaption.TabIndex = 2
        Me.lblCaption.Text = "No portrait."
        '
        'pnlWarningContainer
        '
        Me.pnlWarningContainer.BackColor = System.Drawing.SystemColors.Control
        Me.pnlWarningContainer.Controls.Add(Me.pnlWarningArea)
        Me.pnlWarningContainer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlWarningContainer.Location = New System.Drawing.Point(0, 248)
        Me.pnlWarningContainer.Name = "pnlWarningContainer"
        Me.pnlWarningContainer.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlWarningContainer.Size = New System.Drawing.Size(364, 54)
        Me.pnlWarningContainer.TabIndex = 9
        Me.pnlWarningContainer.Visible = False
        '
        'pnlWarningArea
        '
        Me.pnlWarningArea.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWarningArea.AutoScroll = True
        Me.pnlWarningArea.BackColor = System.Drawing.Color.Red
        Me.pnlWarningArea.Controls.Add(Me.lblWarning)
        Me.pnlWarningArea.Location = New System.Drawing.Point(12, 1)
        Me.pnlWarningArea.Name = "pnlWarningArea"
        Me.pnlWarningArea.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlWarningArea.Size = New System.Drawing.Size(340, 50)
        Me.pnlWarningArea.TabIndex = 9
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.Color.Yellow
        Me.lblWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWarning.Location = New System.Drawing.Point(3, 3)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(334, 44)
        Me.lblWarning.TabIndex = 0
        Me.lblWarning.Text = "Some warning text"
        '
        'frmPortrait
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(364, 342)
        Me.Controls.Add(Me.pnlContentArea)
        Me.Controls.Add(Me.pnlWarningContainer)
        Me.Controls.Add(Me.pnlButtons)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(380, 380)
        Me.Name = "frmPortrait"
        Me.Text = "Portrait"
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlContentArea.ResumeLayout(False)
        Me.pnlInnerContent.ResumeLayout(False)
        Me.pnlWarningContainer.ResumeLayout(False)
        Me.pnlWarningArea.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picPicture As System.Windows.Forms.PictureBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnNone As System.Windows.Forms.Button
    Friend WithEvents pnlContentArea As System.Windows.Forms.Panel
    Friend WithEvents pnlWarningContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlWarningArea As System.Windows.Forms.Panel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents pnlInnerContent As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As MiserAutoHeightLabel
End Class
