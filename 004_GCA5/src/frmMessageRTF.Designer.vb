<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageRTF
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
        Me.rtfText = New System.Windows.Forms.RichTextBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkConfirmOK = New System.Windows.Forms.CheckBox()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtfText
        '
        Me.rtfText.BackColor = System.Drawing.SystemColors.Window
        Me.rtfText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfText.Location = New System.Drawing.Point(0, 44)
        Me.rtfText.Name = "rtfText"
        Me.rtfText.ReadOnly = True
        Me.rtfText.Size = New System.Drawing.Size(480, 287)
        Me.rtfText.TabIndex = 0
        '
        'lblCaption
        '
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Padding = New System.Windows.Forms.Padding(6)
        Me.lblCaption.Size = New System.Drawing.Size(480, 44)
        Me.lblCaption.TabIndex = 1
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Controls.Add(Me.chkConfirmOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.pnlButtons.Location = New System.Drawing.Point(0, 331)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(480, 29)
        Me.pnlButtons.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(402, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        '
        'chkConfirmOK
        '
        Me.chkConfirmOK.AutoSize = True
        Me.chkConfirmOK.Location = New System.Drawing.Point(0, 0)
        Me.chkConfirmOK.Name = "chkConfirmOK"
        Me.chkConfirmOK.Size = New System.Drawing.Size(104, 24)
        Me.chkConfirmOK.TabIndex = 1
        Me.chkConfirmOK.Text = "I have read this message."
        Me.chkConfirmOK.Visible = False
        '
        'frmMessageRTF
        '
        Me.AcceptButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(480, 360)
        Me.Controls.Add(Me.rtfText)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.pnlButtons)
        Me.MinimizeBox = False
        Me.Name = "frmMessageRTF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Message"
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtfText As System.Windows.Forms.RichTextBox
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkConfirmOK As System.Windows.Forms.CheckBox
End Class
