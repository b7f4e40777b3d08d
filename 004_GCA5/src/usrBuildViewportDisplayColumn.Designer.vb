<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrBuildViewportDisplayColumn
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
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.btnShiftLeft = New System.Windows.Forms.Button()
        Me.btnShiftRight = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.btnDeleteMe = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.cmbAlignment = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.chkSortIsNumeric = New System.Windows.Forms.CheckBox()
        Me.txtSortField = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.chkTagIsFormatted = New System.Windows.Forms.CheckBox()
        Me.txtTag = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtSubhead = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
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
        Me.pnlHeader.Size = New System.Drawing.Size(172, 25)
        Me.pnlHeader.TabIndex = 3
        '
        'btnShiftLeft
        '
        Me.btnShiftLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftLeft.Image = My.Resources.Resources.alpha_16_left
        Me.btnShiftLeft.Location = New System.Drawing.Point(122, 0)
        Me.btnShiftLeft.Name = "btnShiftLeft"
        Me.btnShiftLeft.Size = New System.Drawing.Size(24, 24)
        Me.btnShiftLeft.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btnShiftLeft, "Shift this column to the left.")
        Me.btnShiftLeft.UseVisualStyleBackColor = True
        '
        'btnShiftRight
        '
        Me.btnShiftRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftRight.Image = My.Resources.Resources.alpha_16_right
        Me.btnShiftRight.Location = New System.Drawing.Point(145, 0)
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
        Me.btnDeleteMe.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDeleteMe.Location = New System.Drawing.Point(3, 0)
        Me.btnDeleteMe.Name = "btnDeleteMe"
        Me.btnDeleteMe.Size = New System.Drawing.Size(24, 24)
        Me.btnDeleteMe.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnDeleteMe, "Delete this column.")
        Me.btnDeleteMe.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(3, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(172, 343)
        Me.Panel1.TabIndex = 4
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.cmbAlignment)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 201)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(166, 42)
        Me.Panel5.TabIndex = 4
        '
        'cmbAlignment
        '
        Me.cmbAlignment.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlignment.FormattingEnabled = True
        Me.cmbAlignment.Items.AddRange(New Object() {"Left", "Center", "Right"})
        Me.cmbAlignment.Location = New System.Drawing.Point(0, 19)
        Me.cmbAlignment.Name = "cmbAlignment"
        Me.cmbAlignment.Size = New System.Drawing.Size(166, 21)
        Me.cmbAlignment.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label4.Size = New System.Drawing.Size(53, 19)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Alignment"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txtWidth)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 159)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(166, 42)
        Me.Panel4.TabIndex = 3
        '
        'txtWidth
        '
        Me.txtWidth.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtWidth.Location = New System.Drawing.Point(0, 19)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(166, 20)
        Me.txtWidth.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label3.Size = New System.Drawing.Size(59, 19)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Width Text"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkSortIsNumeric)
        Me.Panel3.Controls.Add(Me.txtSortField)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 102)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(166, 57)
        Me.Panel3.TabIndex = 2
        '
        'chkSortIsNumeric
        '
        Me.chkSortIsNumeric.AutoSize = True
        Me.chkSortIsNumeric.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSortIsNumeric.Location = New System.Drawing.Point(0, 39)
        Me.chkSortIsNumeric.Name = "chkSortIsNumeric"
        Me.chkSortIsNumeric.Size = New System.Drawing.Size(166, 17)
        Me.chkSortIsNumeric.TabIndex = 7
        Me.chkSortIsNumeric.Text = "Is numeric"
        Me.chkSortIsNumeric.UseVisualStyleBackColor = True
        '
        'txtSortField
        '
        Me.txtSortField.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtSortField.Location = New System.Drawing.Point(0, 19)
        Me.txtSortField.Name = "txtSortField"
        Me.txtSortField.Size = New System.Drawing.Size(166, 20)
        Me.txtSortField.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(48, 19)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Sort Tag"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.chkTagIsFormatted)
        Me.Panel6.Controls.Add(Me.txtTag)
        Me.Panel6.Controls.Add(Me.Label5)
        Me.Panel6.Controls.Add(Me.Button1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(3, 45)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(166, 57)
        Me.Panel6.TabIndex = 1
        '
        'chkTagIsFormatted
        '
        Me.chkTagIsFormatted.AutoSize = True
        Me.chkTagIsFormatted.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkTagIsFormatted.Location = New System.Drawing.Point(0, 39)
        Me.chkTagIsFormatted.Name = "chkTagIsFormatted"
        Me.chkTagIsFormatted.Size = New System.Drawing.Size(137, 17)
        Me.chkTagIsFormatted.TabIndex = 14
        Me.chkTagIsFormatted.Text = "Uses a format"
        Me.chkTagIsFormatted.UseVisualStyleBackColor = True
        '
        'txtTag
        '
        Me.txtTag.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtTag.Location = New System.Drawing.Point(0, 19)
        Me.txtTag.Name = "txtTag"
        Me.txtTag.Size = New System.Drawing.Size(137, 20)
        Me.txtTag.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label5.Size = New System.Drawing.Size(26, 19)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Tag"
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button1.Image = My.Resources.Resources.alpha_24_design
        Me.Button1.Location = New System.Drawing.Point(137, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(29, 57)
        Me.Button1.TabIndex = 15
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtSubhead)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(166, 42)
        Me.Panel2.TabIndex = 0
        '
        'txtSubhead
        '
        Me.txtSubhead.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtSubhead.Location = New System.Drawing.Point(0, 16)
        Me.txtSubhead.Name = "txtSubhead"
        Me.txtSubhead.Size = New System.Drawing.Size(166, 20)
        Me.txtSubhead.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(50, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Subhead"
        '
        'usrBuildViewportDisplayColumn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlHeader)
        Me.Name = "usrBuildViewportDisplayColumn"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(178, 374)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents btnShiftLeft As System.Windows.Forms.Button
    Friend WithEvents btnShiftRight As System.Windows.Forms.Button
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnDeleteMe As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents chkTagIsFormatted As System.Windows.Forms.CheckBox
    Friend WithEvents txtTag As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents cmbAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkSortIsNumeric As System.Windows.Forms.CheckBox
    Friend WithEvents txtSortField As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtSubhead As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
