<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrBuildPartyColumn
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
        Me.components = New System.ComponentModel.Container()
        Me.btnAddBlock = New System.Windows.Forms.Button()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.btnShiftLeft = New System.Windows.Forms.Button()
        Me.btnShiftRight = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.btnDeleteMe = New System.Windows.Forms.Button()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlContent = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlHeader.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAddBlock
        '
        Me.btnAddBlock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddBlock.Location = New System.Drawing.Point(3, 34)
        Me.btnAddBlock.Name = "btnAddBlock"
        Me.btnAddBlock.Size = New System.Drawing.Size(75, 23)
        Me.btnAddBlock.TabIndex = 2
        Me.btnAddBlock.Text = "Add Block"
        Me.ToolTip1.SetToolTip(Me.btnAddBlock, "Add a new block to this column.")
        Me.btnAddBlock.UseVisualStyleBackColor = True
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.btnShiftLeft)
        Me.pnlHeader.Controls.Add(Me.btnShiftRight)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Controls.Add(Me.btnDeleteMe)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(3, 3)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(167, 25)
        Me.pnlHeader.TabIndex = 2
        '
        'btnShiftLeft
        '
        Me.btnShiftLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftLeft.Image = Global.GCA5.My.Resources.Resources.alpha_16_left
        Me.btnShiftLeft.Location = New System.Drawing.Point(117, 0)
        Me.btnShiftLeft.Name = "btnShiftLeft"
        Me.btnShiftLeft.Size = New System.Drawing.Size(24, 24)
        Me.btnShiftLeft.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btnShiftLeft, "Shift this column to the left.")
        Me.btnShiftLeft.UseVisualStyleBackColor = True
        '
        'btnShiftRight
        '
        Me.btnShiftRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftRight.Image = Global.GCA5.My.Resources.Resources.alpha_16_right
        Me.btnShiftRight.Location = New System.Drawing.Point(140, 0)
        Me.btnShiftRight.Name = "btnShiftRight"
        Me.btnShiftRight.Size = New System.Drawing.Size(24, 24)
        Me.btnShiftRight.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnShiftRight, "Shift this column to the right.")
        Me.btnShiftRight.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Location = New System.Drawing.Point(33, 5)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(42, 13)
        Me.lblHeader.TabIndex = 1
        Me.lblHeader.Text = "Column"
        '
        'btnDeleteMe
        '
        Me.btnDeleteMe.Image = Global.GCA5.My.Resources.Resources.alpha_16_delete
        Me.btnDeleteMe.Location = New System.Drawing.Point(3, 0)
        Me.btnDeleteMe.Name = "btnDeleteMe"
        Me.btnDeleteMe.Size = New System.Drawing.Size(24, 24)
        Me.btnDeleteMe.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnDeleteMe, "Delete this column.")
        Me.btnDeleteMe.UseVisualStyleBackColor = True
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.Controls.Add(Me.Label1)
        Me.pnlButtons.Controls.Add(Me.txtWidth)
        Me.pnlButtons.Controls.Add(Me.btnAddBlock)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButtons.Location = New System.Drawing.Point(3, 28)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(167, 63)
        Me.pnlButtons.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Minimum column width"
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(129, 6)
        Me.txtWidth.MaxLength = 3
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(35, 20)
        Me.txtWidth.TabIndex = 1
        Me.txtWidth.Text = "0"
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(3, 91)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(167, 229)
        Me.pnlContent.TabIndex = 3
        Me.pnlContent.WrapContents = False
        '
        'usrBuildPartyColumn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlHeader)
        Me.Name = "usrBuildPartyColumn"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(173, 323)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAddBlock As System.Windows.Forms.Button
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnDeleteMe As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnShiftLeft As System.Windows.Forms.Button
    Friend WithEvents btnShiftRight As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlContent As System.Windows.Forms.FlowLayoutPanel

End Class
