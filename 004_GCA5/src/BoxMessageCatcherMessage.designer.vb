<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxMessageCatcherMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BoxMessageCatcherMessage))
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.chkDismiss = New System.Windows.Forms.CheckBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.pnlCheckbox = New System.Windows.Forms.Panel()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.pnlInfo.SuspendLayout()
        Me.pnlCheckbox.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaption.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblCaption.Location = New System.Drawing.Point(0, 2)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(89, 13)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Message Caption"
        '
        'chkDismiss
        '
        Me.chkDismiss.AutoSize = True
        Me.chkDismiss.Location = New System.Drawing.Point(3, 3)
        Me.chkDismiss.Name = "chkDismiss"
        Me.chkDismiss.Size = New System.Drawing.Size(125, 17)
        Me.chkDismiss.TabIndex = 1
        Me.chkDismiss.Tag = ""
        Me.chkDismiss.Text = "Dismiss this message"
        Me.chkDismiss.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(0, 16)
        Me.lblMessage.MaximumSize = New System.Drawing.Size(190, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(190, 65)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.Text = resources.GetString("lblMessage.Text")
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.Color.MistyRose
        Me.pnlInfo.Controls.Add(Me.pnlCheckbox)
        Me.pnlInfo.Controls.Add(Me.pnlCaption)
        Me.pnlInfo.Controls.Add(Me.lblMessage)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(301, 181)
        Me.pnlInfo.TabIndex = 3
        '
        'pnlCheckbox
        '
        Me.pnlCheckbox.Controls.Add(Me.chkDismiss)
        Me.pnlCheckbox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCheckbox.Location = New System.Drawing.Point(0, 161)
        Me.pnlCheckbox.Name = "pnlCheckbox"
        Me.pnlCheckbox.Size = New System.Drawing.Size(301, 20)
        Me.pnlCheckbox.TabIndex = 4
        '
        'pnlCaption
        '
        Me.pnlCaption.AutoSize = True
        Me.pnlCaption.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCaption.Location = New System.Drawing.Point(0, 0)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(301, 17)
        Me.pnlCaption.TabIndex = 3
        '
        'BoxMessageCatcherMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlInfo)
        Me.Name = "BoxMessageCatcherMessage"
        Me.Size = New System.Drawing.Size(301, 181)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfo.PerformLayout()
        Me.pnlCheckbox.ResumeLayout(False)
        Me.pnlCheckbox.PerformLayout()
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents chkDismiss As System.Windows.Forms.CheckBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents pnlCheckbox As System.Windows.Forms.Panel
End Class
