<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleAttributesBlock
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
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.txtAdjustHP = New System.Windows.Forms.TextBox()
        Me.txtAdjustFP = New System.Windows.Forms.TextBox()
        Me.lblFP = New System.Windows.Forms.Label()
        Me.capFP = New System.Windows.Forms.Label()
        Me.lblHP = New System.Windows.Forms.Label()
        Me.capHP = New System.Windows.Forms.Label()
        Me.lblDR = New System.Windows.Forms.Label()
        Me.capDR = New System.Windows.Forms.Label()
        Me.lblDodge = New System.Windows.Forms.Label()
        Me.capDodge = New System.Windows.Forms.Label()
        Me.lblMove = New System.Windows.Forms.Label()
        Me.capMove = New System.Windows.Forms.Label()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.capSpeed = New System.Windows.Forms.Label()
        Me.lblPer = New System.Windows.Forms.Label()
        Me.capPer = New System.Windows.Forms.Label()
        Me.lblWill = New System.Windows.Forms.Label()
        Me.capWill = New System.Windows.Forms.Label()
        Me.lblHT = New System.Windows.Forms.Label()
        Me.capHT = New System.Windows.Forms.Label()
        Me.lblIQ = New System.Windows.Forms.Label()
        Me.capIQ = New System.Windows.Forms.Label()
        Me.lblDX = New System.Windows.Forms.Label()
        Me.capDX = New System.Windows.Forms.Label()
        Me.lblST = New System.Windows.Forms.Label()
        Me.capST = New System.Windows.Forms.Label()
        Me.lblReaction = New System.Windows.Forms.Label()
        Me.capReaction = New System.Windows.Forms.Label()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlSurface.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.Controls.Add(Me.pnlContent)
        Me.pnlSurface.Controls.Add(Me.lblHeader)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSurface.Size = New System.Drawing.Size(212, 362)
        Me.pnlSurface.TabIndex = 5
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.txtAdjustHP)
        Me.pnlContent.Controls.Add(Me.txtAdjustFP)
        Me.pnlContent.Controls.Add(Me.lblFP)
        Me.pnlContent.Controls.Add(Me.capFP)
        Me.pnlContent.Controls.Add(Me.lblHP)
        Me.pnlContent.Controls.Add(Me.capHP)
        Me.pnlContent.Controls.Add(Me.lblDR)
        Me.pnlContent.Controls.Add(Me.capDR)
        Me.pnlContent.Controls.Add(Me.lblDodge)
        Me.pnlContent.Controls.Add(Me.capDodge)
        Me.pnlContent.Controls.Add(Me.lblMove)
        Me.pnlContent.Controls.Add(Me.capMove)
        Me.pnlContent.Controls.Add(Me.lblSpeed)
        Me.pnlContent.Controls.Add(Me.capSpeed)
        Me.pnlContent.Controls.Add(Me.lblPer)
        Me.pnlContent.Controls.Add(Me.capPer)
        Me.pnlContent.Controls.Add(Me.lblWill)
        Me.pnlContent.Controls.Add(Me.capWill)
        Me.pnlContent.Controls.Add(Me.lblHT)
        Me.pnlContent.Controls.Add(Me.capHT)
        Me.pnlContent.Controls.Add(Me.lblIQ)
        Me.pnlContent.Controls.Add(Me.capIQ)
        Me.pnlContent.Controls.Add(Me.lblDX)
        Me.pnlContent.Controls.Add(Me.capDX)
        Me.pnlContent.Controls.Add(Me.lblST)
        Me.pnlContent.Controls.Add(Me.capST)
        Me.pnlContent.Controls.Add(Me.lblReaction)
        Me.pnlContent.Controls.Add(Me.capReaction)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(3, 22)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(206, 337)
        Me.pnlContent.TabIndex = 54
        '
        'txtAdjustHP
        '
        Me.txtAdjustHP.Location = New System.Drawing.Point(140, 244)
        Me.txtAdjustHP.Name = "txtAdjustHP"
        Me.txtAdjustHP.Size = New System.Drawing.Size(41, 20)
        Me.txtAdjustHP.TabIndex = 53
        Me.txtAdjustHP.Text = "5"
        '
        'txtAdjustFP
        '
        Me.txtAdjustFP.Location = New System.Drawing.Point(140, 266)
        Me.txtAdjustFP.Name = "txtAdjustFP"
        Me.txtAdjustFP.Size = New System.Drawing.Size(41, 20)
        Me.txtAdjustFP.TabIndex = 52
        Me.txtAdjustFP.Text = "5"
        '
        'lblFP
        '
        Me.lblFP.Location = New System.Drawing.Point(84, 267)
        Me.lblFP.Margin = New System.Windows.Forms.Padding(3)
        Me.lblFP.Name = "lblFP"
        Me.lblFP.Size = New System.Drawing.Size(50, 16)
        Me.lblFP.TabIndex = 25
        Me.lblFP.Text = "10 / 10"
        Me.lblFP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capFP
        '
        Me.capFP.Location = New System.Drawing.Point(3, 267)
        Me.capFP.Margin = New System.Windows.Forms.Padding(3)
        Me.capFP.Name = "capFP"
        Me.capFP.Size = New System.Drawing.Size(75, 16)
        Me.capFP.TabIndex = 24
        Me.capFP.Text = "FP"
        Me.capFP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHP
        '
        Me.lblHP.Location = New System.Drawing.Point(84, 245)
        Me.lblHP.Margin = New System.Windows.Forms.Padding(3)
        Me.lblHP.Name = "lblHP"
        Me.lblHP.Size = New System.Drawing.Size(50, 16)
        Me.lblHP.TabIndex = 23
        Me.lblHP.Text = "10 / 10"
        Me.lblHP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capHP
        '
        Me.capHP.Location = New System.Drawing.Point(3, 245)
        Me.capHP.Margin = New System.Windows.Forms.Padding(3)
        Me.capHP.Name = "capHP"
        Me.capHP.Size = New System.Drawing.Size(75, 16)
        Me.capHP.TabIndex = 22
        Me.capHP.Text = "HP"
        Me.capHP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDR
        '
        Me.lblDR.Location = New System.Drawing.Point(84, 223)
        Me.lblDR.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDR.Name = "lblDR"
        Me.lblDR.Size = New System.Drawing.Size(50, 16)
        Me.lblDR.TabIndex = 21
        Me.lblDR.Text = "5"
        Me.lblDR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capDR
        '
        Me.capDR.Location = New System.Drawing.Point(3, 223)
        Me.capDR.Margin = New System.Windows.Forms.Padding(3)
        Me.capDR.Name = "capDR"
        Me.capDR.Size = New System.Drawing.Size(75, 16)
        Me.capDR.TabIndex = 20
        Me.capDR.Text = "DR"
        Me.capDR.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDodge
        '
        Me.lblDodge.Location = New System.Drawing.Point(84, 201)
        Me.lblDodge.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDodge.Name = "lblDodge"
        Me.lblDodge.Size = New System.Drawing.Size(50, 16)
        Me.lblDodge.TabIndex = 19
        Me.lblDodge.Text = "10"
        Me.lblDodge.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capDodge
        '
        Me.capDodge.Location = New System.Drawing.Point(3, 201)
        Me.capDodge.Margin = New System.Windows.Forms.Padding(3)
        Me.capDodge.Name = "capDodge"
        Me.capDodge.Size = New System.Drawing.Size(75, 16)
        Me.capDodge.TabIndex = 18
        Me.capDodge.Text = "Dodge"
        Me.capDodge.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMove
        '
        Me.lblMove.Location = New System.Drawing.Point(84, 179)
        Me.lblMove.Margin = New System.Windows.Forms.Padding(3)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.Size = New System.Drawing.Size(50, 16)
        Me.lblMove.TabIndex = 17
        Me.lblMove.Text = "6"
        Me.lblMove.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capMove
        '
        Me.capMove.Location = New System.Drawing.Point(3, 179)
        Me.capMove.Margin = New System.Windows.Forms.Padding(3)
        Me.capMove.Name = "capMove"
        Me.capMove.Size = New System.Drawing.Size(75, 16)
        Me.capMove.TabIndex = 16
        Me.capMove.Text = "Move"
        Me.capMove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSpeed
        '
        Me.lblSpeed.Location = New System.Drawing.Point(84, 157)
        Me.lblSpeed.Margin = New System.Windows.Forms.Padding(3)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(50, 16)
        Me.lblSpeed.TabIndex = 15
        Me.lblSpeed.Text = "6"
        Me.lblSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capSpeed
        '
        Me.capSpeed.Location = New System.Drawing.Point(3, 157)
        Me.capSpeed.Margin = New System.Windows.Forms.Padding(3)
        Me.capSpeed.Name = "capSpeed"
        Me.capSpeed.Size = New System.Drawing.Size(75, 16)
        Me.capSpeed.TabIndex = 14
        Me.capSpeed.Text = "Speed"
        Me.capSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPer
        '
        Me.lblPer.Location = New System.Drawing.Point(84, 135)
        Me.lblPer.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPer.Name = "lblPer"
        Me.lblPer.Size = New System.Drawing.Size(50, 16)
        Me.lblPer.TabIndex = 13
        Me.lblPer.Text = "10"
        Me.lblPer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capPer
        '
        Me.capPer.Location = New System.Drawing.Point(3, 135)
        Me.capPer.Margin = New System.Windows.Forms.Padding(3)
        Me.capPer.Name = "capPer"
        Me.capPer.Size = New System.Drawing.Size(75, 16)
        Me.capPer.TabIndex = 12
        Me.capPer.Text = "Per"
        Me.capPer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWill
        '
        Me.lblWill.Location = New System.Drawing.Point(84, 113)
        Me.lblWill.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWill.Name = "lblWill"
        Me.lblWill.Size = New System.Drawing.Size(50, 16)
        Me.lblWill.TabIndex = 11
        Me.lblWill.Text = "10"
        Me.lblWill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capWill
        '
        Me.capWill.Location = New System.Drawing.Point(3, 113)
        Me.capWill.Margin = New System.Windows.Forms.Padding(3)
        Me.capWill.Name = "capWill"
        Me.capWill.Size = New System.Drawing.Size(75, 16)
        Me.capWill.TabIndex = 10
        Me.capWill.Text = "Will"
        Me.capWill.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHT
        '
        Me.lblHT.Location = New System.Drawing.Point(84, 91)
        Me.lblHT.Margin = New System.Windows.Forms.Padding(3)
        Me.lblHT.Name = "lblHT"
        Me.lblHT.Size = New System.Drawing.Size(50, 16)
        Me.lblHT.TabIndex = 9
        Me.lblHT.Text = "10"
        Me.lblHT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capHT
        '
        Me.capHT.Location = New System.Drawing.Point(3, 91)
        Me.capHT.Margin = New System.Windows.Forms.Padding(3)
        Me.capHT.Name = "capHT"
        Me.capHT.Size = New System.Drawing.Size(75, 16)
        Me.capHT.TabIndex = 8
        Me.capHT.Text = "HT"
        Me.capHT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblIQ
        '
        Me.lblIQ.Location = New System.Drawing.Point(84, 69)
        Me.lblIQ.Margin = New System.Windows.Forms.Padding(3)
        Me.lblIQ.Name = "lblIQ"
        Me.lblIQ.Size = New System.Drawing.Size(50, 16)
        Me.lblIQ.TabIndex = 7
        Me.lblIQ.Text = "10"
        Me.lblIQ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capIQ
        '
        Me.capIQ.Location = New System.Drawing.Point(3, 69)
        Me.capIQ.Margin = New System.Windows.Forms.Padding(3)
        Me.capIQ.Name = "capIQ"
        Me.capIQ.Size = New System.Drawing.Size(75, 16)
        Me.capIQ.TabIndex = 6
        Me.capIQ.Text = "IQ"
        Me.capIQ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDX
        '
        Me.lblDX.Location = New System.Drawing.Point(84, 47)
        Me.lblDX.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDX.Name = "lblDX"
        Me.lblDX.Size = New System.Drawing.Size(50, 16)
        Me.lblDX.TabIndex = 5
        Me.lblDX.Text = "10"
        Me.lblDX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capDX
        '
        Me.capDX.Location = New System.Drawing.Point(3, 47)
        Me.capDX.Margin = New System.Windows.Forms.Padding(3)
        Me.capDX.Name = "capDX"
        Me.capDX.Size = New System.Drawing.Size(75, 16)
        Me.capDX.TabIndex = 4
        Me.capDX.Text = "DX"
        Me.capDX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblST
        '
        Me.lblST.Location = New System.Drawing.Point(84, 25)
        Me.lblST.Margin = New System.Windows.Forms.Padding(3)
        Me.lblST.Name = "lblST"
        Me.lblST.Size = New System.Drawing.Size(50, 16)
        Me.lblST.TabIndex = 3
        Me.lblST.Text = "10"
        Me.lblST.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capST
        '
        Me.capST.Location = New System.Drawing.Point(3, 25)
        Me.capST.Margin = New System.Windows.Forms.Padding(3)
        Me.capST.Name = "capST"
        Me.capST.Size = New System.Drawing.Size(75, 16)
        Me.capST.TabIndex = 2
        Me.capST.Text = "ST"
        Me.capST.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblReaction
        '
        Me.lblReaction.Location = New System.Drawing.Point(84, 3)
        Me.lblReaction.Margin = New System.Windows.Forms.Padding(3)
        Me.lblReaction.Name = "lblReaction"
        Me.lblReaction.Size = New System.Drawing.Size(50, 16)
        Me.lblReaction.TabIndex = 1
        Me.lblReaction.Text = "+2/+4"
        Me.lblReaction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capReaction
        '
        Me.capReaction.Location = New System.Drawing.Point(3, 3)
        Me.capReaction.Margin = New System.Windows.Forms.Padding(3)
        Me.capReaction.Name = "capReaction"
        Me.capReaction.Size = New System.Drawing.Size(75, 16)
        Me.capReaction.TabIndex = 0
        Me.capReaction.Text = "Reaction"
        Me.capReaction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Location = New System.Drawing.Point(3, 3)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblHeader.Size = New System.Drawing.Size(39, 19)
        Me.lblHeader.TabIndex = 55
        Me.lblHeader.Text = "Label2"
        '
        'PartyConsoleAttributesBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleAttributesBlock"
        Me.Size = New System.Drawing.Size(212, 481)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents txtAdjustHP As System.Windows.Forms.TextBox
    Friend WithEvents txtAdjustFP As System.Windows.Forms.TextBox
    Friend WithEvents lblFP As System.Windows.Forms.Label
    Friend WithEvents capFP As System.Windows.Forms.Label
    Friend WithEvents lblHP As System.Windows.Forms.Label
    Friend WithEvents capHP As System.Windows.Forms.Label
    Friend WithEvents lblDR As System.Windows.Forms.Label
    Friend WithEvents capDR As System.Windows.Forms.Label
    Friend WithEvents lblDodge As System.Windows.Forms.Label
    Friend WithEvents capDodge As System.Windows.Forms.Label
    Friend WithEvents lblMove As System.Windows.Forms.Label
    Friend WithEvents capMove As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents capSpeed As System.Windows.Forms.Label
    Friend WithEvents lblPer As System.Windows.Forms.Label
    Friend WithEvents capPer As System.Windows.Forms.Label
    Friend WithEvents lblWill As System.Windows.Forms.Label
    Friend WithEvents capWill As System.Windows.Forms.Label
    Friend WithEvents lblHT As System.Windows.Forms.Label
    Friend WithEvents capHT As System.Windows.Forms.Label
    Friend WithEvents lblIQ As System.Windows.Forms.Label
    Friend WithEvents capIQ As System.Windows.Forms.Label
    Friend WithEvents lblDX As System.Windows.Forms.Label
    Friend WithEvents capDX As System.Windows.Forms.Label
    Friend WithEvents lblST As System.Windows.Forms.Label
    Friend WithEvents capST As System.Windows.Forms.Label
    Friend WithEvents lblReaction As System.Windows.Forms.Label
    Friend WithEvents capReaction As System.Windows.Forms.Label
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
End Class
