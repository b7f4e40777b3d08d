<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleAttributesBlockHorizontal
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
        Me.pnlSurface = New System.Windows.Forms.Panel
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.txtAdjustHP = New System.Windows.Forms.TextBox
        Me.txtAdjustFP = New System.Windows.Forms.TextBox
        Me.lblFP = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.lblHP = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblDR = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.lblDodge = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblMove = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblSpeed = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblPer = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblWill = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblHT = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblIQ = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblDX = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblST = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblReaction = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlSurface.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.Controls.Add(Me.pnlContent)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSurface.Size = New System.Drawing.Size(839, 58)
        Me.pnlSurface.TabIndex = 7
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.txtAdjustHP)
        Me.pnlContent.Controls.Add(Me.txtAdjustFP)
        Me.pnlContent.Controls.Add(Me.lblFP)
        Me.pnlContent.Controls.Add(Me.Label26)
        Me.pnlContent.Controls.Add(Me.lblHP)
        Me.pnlContent.Controls.Add(Me.Label24)
        Me.pnlContent.Controls.Add(Me.lblDR)
        Me.pnlContent.Controls.Add(Me.Label22)
        Me.pnlContent.Controls.Add(Me.lblDodge)
        Me.pnlContent.Controls.Add(Me.Label20)
        Me.pnlContent.Controls.Add(Me.lblMove)
        Me.pnlContent.Controls.Add(Me.Label18)
        Me.pnlContent.Controls.Add(Me.lblSpeed)
        Me.pnlContent.Controls.Add(Me.Label16)
        Me.pnlContent.Controls.Add(Me.lblPer)
        Me.pnlContent.Controls.Add(Me.Label14)
        Me.pnlContent.Controls.Add(Me.lblWill)
        Me.pnlContent.Controls.Add(Me.Label12)
        Me.pnlContent.Controls.Add(Me.lblHT)
        Me.pnlContent.Controls.Add(Me.Label10)
        Me.pnlContent.Controls.Add(Me.lblIQ)
        Me.pnlContent.Controls.Add(Me.Label8)
        Me.pnlContent.Controls.Add(Me.lblDX)
        Me.pnlContent.Controls.Add(Me.Label6)
        Me.pnlContent.Controls.Add(Me.lblST)
        Me.pnlContent.Controls.Add(Me.Label4)
        Me.pnlContent.Controls.Add(Me.lblReaction)
        Me.pnlContent.Controls.Add(Me.Label1)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(3, 3)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(833, 52)
        Me.pnlContent.TabIndex = 54
        '
        'txtAdjustHP
        '
        Me.txtAdjustHP.Location = New System.Drawing.Point(675, 24)
        Me.txtAdjustHP.Name = "txtAdjustHP"
        Me.txtAdjustHP.Size = New System.Drawing.Size(41, 20)
        Me.txtAdjustHP.TabIndex = 53
        Me.txtAdjustHP.Text = "5"
        '
        'txtAdjustFP
        '
        Me.txtAdjustFP.Location = New System.Drawing.Point(778, 24)
        Me.txtAdjustFP.Name = "txtAdjustFP"
        Me.txtAdjustFP.Size = New System.Drawing.Size(41, 20)
        Me.txtAdjustFP.TabIndex = 52
        Me.txtAdjustFP.Text = "5"
        '
        'lblFP
        '
        Me.lblFP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFP.Location = New System.Drawing.Point(722, 25)
        Me.lblFP.Margin = New System.Windows.Forms.Padding(3)
        Me.lblFP.Name = "lblFP"
        Me.lblFP.Size = New System.Drawing.Size(50, 16)
        Me.lblFP.TabIndex = 25
        Me.lblFP.Text = "10 / 10"
        Me.lblFP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(722, 3)
        Me.Label26.Margin = New System.Windows.Forms.Padding(3)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(50, 16)
        Me.Label26.TabIndex = 24
        Me.Label26.Text = "FP"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHP
        '
        Me.lblHP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHP.Location = New System.Drawing.Point(619, 25)
        Me.lblHP.Margin = New System.Windows.Forms.Padding(3)
        Me.lblHP.Name = "lblHP"
        Me.lblHP.Size = New System.Drawing.Size(50, 16)
        Me.lblHP.TabIndex = 23
        Me.lblHP.Text = "10 / 10"
        Me.lblHP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(619, 3)
        Me.Label24.Margin = New System.Windows.Forms.Padding(3)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(50, 16)
        Me.Label24.TabIndex = 22
        Me.Label24.Text = "HP"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDR
        '
        Me.lblDR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDR.Location = New System.Drawing.Point(563, 25)
        Me.lblDR.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDR.Name = "lblDR"
        Me.lblDR.Size = New System.Drawing.Size(50, 16)
        Me.lblDR.TabIndex = 21
        Me.lblDR.Text = "5"
        Me.lblDR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(563, 3)
        Me.Label22.Margin = New System.Windows.Forms.Padding(3)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(50, 16)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "DR"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDodge
        '
        Me.lblDodge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDodge.Location = New System.Drawing.Point(507, 25)
        Me.lblDodge.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDodge.Name = "lblDodge"
        Me.lblDodge.Size = New System.Drawing.Size(50, 16)
        Me.lblDodge.TabIndex = 19
        Me.lblDodge.Text = "10"
        Me.lblDodge.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(507, 3)
        Me.Label20.Margin = New System.Windows.Forms.Padding(3)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(50, 16)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "Dodge"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMove
        '
        Me.lblMove.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMove.Location = New System.Drawing.Point(451, 25)
        Me.lblMove.Margin = New System.Windows.Forms.Padding(3)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.Size = New System.Drawing.Size(50, 16)
        Me.lblMove.TabIndex = 17
        Me.lblMove.Text = "6"
        Me.lblMove.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(451, 3)
        Me.Label18.Margin = New System.Windows.Forms.Padding(3)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(50, 16)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "Move"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSpeed
        '
        Me.lblSpeed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpeed.Location = New System.Drawing.Point(395, 25)
        Me.lblSpeed.Margin = New System.Windows.Forms.Padding(3)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(50, 16)
        Me.lblSpeed.TabIndex = 15
        Me.lblSpeed.Text = "6"
        Me.lblSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(395, 3)
        Me.Label16.Margin = New System.Windows.Forms.Padding(3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(50, 16)
        Me.Label16.TabIndex = 14
        Me.Label16.Text = "Speed"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPer
        '
        Me.lblPer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPer.Location = New System.Drawing.Point(339, 25)
        Me.lblPer.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPer.Name = "lblPer"
        Me.lblPer.Size = New System.Drawing.Size(50, 16)
        Me.lblPer.TabIndex = 13
        Me.lblPer.Text = "10"
        Me.lblPer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(339, 3)
        Me.Label14.Margin = New System.Windows.Forms.Padding(3)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 16)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Per"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWill
        '
        Me.lblWill.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWill.Location = New System.Drawing.Point(283, 25)
        Me.lblWill.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWill.Name = "lblWill"
        Me.lblWill.Size = New System.Drawing.Size(50, 16)
        Me.lblWill.TabIndex = 11
        Me.lblWill.Text = "10"
        Me.lblWill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(283, 3)
        Me.Label12.Margin = New System.Windows.Forms.Padding(3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 16)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Will"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHT
        '
        Me.lblHT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHT.Location = New System.Drawing.Point(227, 25)
        Me.lblHT.Margin = New System.Windows.Forms.Padding(3)
        Me.lblHT.Name = "lblHT"
        Me.lblHT.Size = New System.Drawing.Size(50, 16)
        Me.lblHT.TabIndex = 9
        Me.lblHT.Text = "10"
        Me.lblHT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(227, 3)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 16)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "HT"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblIQ
        '
        Me.lblIQ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIQ.Location = New System.Drawing.Point(171, 25)
        Me.lblIQ.Margin = New System.Windows.Forms.Padding(3)
        Me.lblIQ.Name = "lblIQ"
        Me.lblIQ.Size = New System.Drawing.Size(50, 16)
        Me.lblIQ.TabIndex = 7
        Me.lblIQ.Text = "10"
        Me.lblIQ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(171, 3)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "IQ"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDX
        '
        Me.lblDX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDX.Location = New System.Drawing.Point(115, 25)
        Me.lblDX.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDX.Name = "lblDX"
        Me.lblDX.Size = New System.Drawing.Size(50, 16)
        Me.lblDX.TabIndex = 5
        Me.lblDX.Text = "10"
        Me.lblDX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(115, 3)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "DX"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblST
        '
        Me.lblST.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST.Location = New System.Drawing.Point(59, 25)
        Me.lblST.Margin = New System.Windows.Forms.Padding(3)
        Me.lblST.Name = "lblST"
        Me.lblST.Size = New System.Drawing.Size(50, 16)
        Me.lblST.TabIndex = 3
        Me.lblST.Text = "10"
        Me.lblST.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(59, 3)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "ST"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblReaction
        '
        Me.lblReaction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblReaction.Location = New System.Drawing.Point(3, 25)
        Me.lblReaction.Margin = New System.Windows.Forms.Padding(3)
        Me.lblReaction.Name = "lblReaction"
        Me.lblReaction.Size = New System.Drawing.Size(50, 16)
        Me.lblReaction.TabIndex = 1
        Me.lblReaction.Text = "+2/+4"
        Me.lblReaction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Reaction"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PartyConsoleAttributesBlockHorizontal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleAttributesBlockHorizontal"
        Me.Size = New System.Drawing.Size(839, 97)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents txtAdjustHP As System.Windows.Forms.TextBox
    Friend WithEvents txtAdjustFP As System.Windows.Forms.TextBox
    Friend WithEvents lblFP As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lblHP As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents lblDR As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblDodge As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblMove As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblPer As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblWill As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblHT As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblIQ As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblDX As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblST As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblReaction As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
