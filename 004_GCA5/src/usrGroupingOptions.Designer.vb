<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrGroupingOptions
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
        Me.MainBlock = New GCA5.MiserOptionsBlock()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.radGroupByTag = New System.Windows.Forms.RadioButton()
        Me.radGroupByCat = New System.Windows.Forms.RadioButton()
        Me.radNoGroup = New System.Windows.Forms.RadioButton()
        Me.lblSpecifiedTag = New System.Windows.Forms.Label()
        Me.pnlSpecifiedTag = New System.Windows.Forms.Panel()
        Me.cmbSpecifiedTag = New System.Windows.Forms.ComboBox()
        Me.lblTagWarning = New GCA5.MiserWarningLabel()
        Me.chkIncludeTagPartInHeader = New System.Windows.Forms.CheckBox()
        Me.lblIncludeTagPartInHeader = New System.Windows.Forms.Label()
        Me.chkSpecifiedValuesOnly = New System.Windows.Forms.CheckBox()
        Me.pnlSpecifiedValuesList = New System.Windows.Forms.Panel()
        Me.txtSpecifiedValuesList = New System.Windows.Forms.TextBox()
        Me.chkGroupsAtEnd = New System.Windows.Forms.CheckBox()
        Me.lblGroupsAtEnd = New System.Windows.Forms.Label()
        Me.MainBlock.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlSpecifiedTag.SuspendLayout()
        Me.pnlSpecifiedValuesList.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainBlock
        '
        Me.MainBlock.BoxColor = System.Drawing.Color.Gainsboro
        Me.MainBlock.ContentBackColor = System.Drawing.Color.White
        Me.MainBlock.Controls.Add(Me.Label1)
        Me.MainBlock.Controls.Add(Me.Panel4)
        Me.MainBlock.Controls.Add(Me.lblSpecifiedTag)
        Me.MainBlock.Controls.Add(Me.pnlSpecifiedTag)
        Me.MainBlock.Controls.Add(Me.lblTagWarning)
        Me.MainBlock.Controls.Add(Me.chkIncludeTagPartInHeader)
        Me.MainBlock.Controls.Add(Me.lblIncludeTagPartInHeader)
        Me.MainBlock.Controls.Add(Me.chkSpecifiedValuesOnly)
        Me.MainBlock.Controls.Add(Me.pnlSpecifiedValuesList)
        Me.MainBlock.Controls.Add(Me.chkGroupsAtEnd)
        Me.MainBlock.Controls.Add(Me.lblGroupsAtEnd)
        Me.MainBlock.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainBlock.Location = New System.Drawing.Point(0, 0)
        Me.MainBlock.Name = "MainBlock"
        Me.MainBlock.Prompt = ""
        Me.MainBlock.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MainBlock.PromptForeColor = System.Drawing.Color.Black
        Me.MainBlock.Size = New System.Drawing.Size(555, 347)
        Me.MainBlock.TabIndex = 0
        Me.MainBlock.Title = "Trait Groups"
        Me.MainBlock.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MainBlock.TitleForeColor = System.Drawing.Color.Black
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 22)
        Me.Label1.MaximumSize = New System.Drawing.Size(537, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(537, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(537, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "When listing these traits, the traits should be grouped in what way?"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.radGroupByTag)
        Me.Panel4.Controls.Add(Me.radGroupByCat)
        Me.Panel4.Controls.Add(Me.radNoGroup)
        Me.Panel4.Location = New System.Drawing.Point(9, 41)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(537, 74)
        Me.Panel4.TabIndex = 0
        '
        'radGroupByTag
        '
        Me.radGroupByTag.AutoSize = True
        Me.radGroupByTag.Location = New System.Drawing.Point(3, 49)
        Me.radGroupByTag.Name = "radGroupByTag"
        Me.radGroupByTag.Size = New System.Drawing.Size(131, 17)
        Me.radGroupByTag.TabIndex = 2
        Me.radGroupByTag.TabStop = True
        Me.radGroupByTag.Text = "Group by specified tag"
        Me.radGroupByTag.UseVisualStyleBackColor = True
        '
        'radGroupByCat
        '
        Me.radGroupByCat.AutoSize = True
        Me.radGroupByCat.Location = New System.Drawing.Point(3, 26)
        Me.radGroupByCat.Name = "radGroupByCat"
        Me.radGroupByCat.Size = New System.Drawing.Size(112, 17)
        Me.radGroupByCat.TabIndex = 1
        Me.radGroupByCat.TabStop = True
        Me.radGroupByCat.Text = "Group by category"
        Me.radGroupByCat.UseVisualStyleBackColor = True
        '
        'radNoGroup
        '
        Me.radNoGroup.AutoSize = True
        Me.radNoGroup.Location = New System.Drawing.Point(3, 3)
        Me.radNoGroup.Name = "radNoGroup"
        Me.radNoGroup.Size = New System.Drawing.Size(87, 17)
        Me.radNoGroup.TabIndex = 0
        Me.radNoGroup.TabStop = True
        Me.radNoGroup.Text = "Do not group"
        Me.radNoGroup.UseVisualStyleBackColor = True
        '
        'lblSpecifiedTag
        '
        Me.lblSpecifiedTag.AutoSize = True
        Me.lblSpecifiedTag.Location = New System.Drawing.Point(9, 115)
        Me.lblSpecifiedTag.MaximumSize = New System.Drawing.Size(537, 0)
        Me.lblSpecifiedTag.MinimumSize = New System.Drawing.Size(537, 0)
        Me.lblSpecifiedTag.Name = "lblSpecifiedTag"
        Me.lblSpecifiedTag.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lblSpecifiedTag.Size = New System.Drawing.Size(537, 16)
        Me.lblSpecifiedTag.TabIndex = 1
        Me.lblSpecifiedTag.Text = "Specify the desired tag here:"
        '
        'pnlSpecifiedTag
        '
        Me.pnlSpecifiedTag.Controls.Add(Me.cmbSpecifiedTag)
        Me.pnlSpecifiedTag.Location = New System.Drawing.Point(9, 131)
        Me.pnlSpecifiedTag.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpecifiedTag.Name = "pnlSpecifiedTag"
        Me.pnlSpecifiedTag.Size = New System.Drawing.Size(537, 30)
        Me.pnlSpecifiedTag.TabIndex = 3
        '
        'cmbSpecifiedTag
        '
        Me.cmbSpecifiedTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSpecifiedTag.FormattingEnabled = True
        Me.cmbSpecifiedTag.Location = New System.Drawing.Point(3, 5)
        Me.cmbSpecifiedTag.Name = "cmbSpecifiedTag"
        Me.cmbSpecifiedTag.Size = New System.Drawing.Size(531, 21)
        Me.cmbSpecifiedTag.TabIndex = 0
        '
        'lblTagWarning
        '
        Me.lblTagWarning.BackColor = System.Drawing.Color.MistyRose
        Me.lblTagWarning.ForeColor = System.Drawing.Color.Black
        Me.lblTagWarning.Image = Global.GCA5.My.Resources.Resources.alpha_16_error
        Me.lblTagWarning.Location = New System.Drawing.Point(9, 161)
        Me.lblTagWarning.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.lblTagWarning.Name = "lblTagWarning"
        Me.lblTagWarning.ScaleImage = False
        Me.lblTagWarning.Size = New System.Drawing.Size(537, 26)
        Me.lblTagWarning.TabIndex = 2
        Me.lblTagWarning.Text = "Grouping by tags that are calculated or managed by GCA is strongly discouraged, a" & _
    "s the tratis may unexpectedly shift location in the list as you are trying to wo" & _
    "rk with them."
        '
        'chkIncludeTagPartInHeader
        '
        Me.chkIncludeTagPartInHeader.AutoSize = True
        Me.chkIncludeTagPartInHeader.Location = New System.Drawing.Point(9, 193)
        Me.chkIncludeTagPartInHeader.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkIncludeTagPartInHeader.Name = "chkIncludeTagPartInHeader"
        Me.chkIncludeTagPartInHeader.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.chkIncludeTagPartInHeader.Size = New System.Drawing.Size(197, 23)
        Me.chkIncludeTagPartInHeader.TabIndex = 4
        Me.chkIncludeTagPartInHeader.Text = "Include the tag in the group headers"
        Me.chkIncludeTagPartInHeader.UseVisualStyleBackColor = True
        '
        'lblIncludeTagPartInHeader
        '
        Me.lblIncludeTagPartInHeader.AutoSize = True
        Me.lblIncludeTagPartInHeader.BackColor = System.Drawing.SystemColors.Info
        Me.lblIncludeTagPartInHeader.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblIncludeTagPartInHeader.Location = New System.Drawing.Point(9, 216)
        Me.lblIncludeTagPartInHeader.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.lblIncludeTagPartInHeader.MaximumSize = New System.Drawing.Size(537, 0)
        Me.lblIncludeTagPartInHeader.MinimumSize = New System.Drawing.Size(537, 0)
        Me.lblIncludeTagPartInHeader.Name = "lblIncludeTagPartInHeader"
        Me.lblIncludeTagPartInHeader.Size = New System.Drawing.Size(537, 13)
        Me.lblIncludeTagPartInHeader.TabIndex = 5
        Me.lblIncludeTagPartInHeader.Text = "When checked, grouping by tag will have group headers in the format of 'tag = valu" & _
    "e' instead of just 'value'."
        '
        'chkSpecifiedValuesOnly
        '
        Me.chkSpecifiedValuesOnly.AutoSize = True
        Me.chkSpecifiedValuesOnly.Location = New System.Drawing.Point(9, 235)
        Me.chkSpecifiedValuesOnly.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkSpecifiedValuesOnly.Name = "chkSpecifiedValuesOnly"
        Me.chkSpecifiedValuesOnly.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.chkSpecifiedValuesOnly.Size = New System.Drawing.Size(254, 23)
        Me.chkSpecifiedValuesOnly.TabIndex = 3
        Me.chkSpecifiedValuesOnly.Text = "Group only traits matching the values listed here:"
        Me.chkSpecifiedValuesOnly.UseVisualStyleBackColor = True
        '
        'pnlSpecifiedValuesList
        '
        Me.pnlSpecifiedValuesList.Controls.Add(Me.txtSpecifiedValuesList)
        Me.pnlSpecifiedValuesList.Location = New System.Drawing.Point(9, 258)
        Me.pnlSpecifiedValuesList.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpecifiedValuesList.Name = "pnlSpecifiedValuesList"
        Me.pnlSpecifiedValuesList.Size = New System.Drawing.Size(537, 28)
        Me.pnlSpecifiedValuesList.TabIndex = 4
        '
        'txtSpecifiedValuesList
        '
        Me.txtSpecifiedValuesList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSpecifiedValuesList.Location = New System.Drawing.Point(3, 3)
        Me.txtSpecifiedValuesList.Name = "txtSpecifiedValuesList"
        Me.txtSpecifiedValuesList.Size = New System.Drawing.Size(531, 20)
        Me.txtSpecifiedValuesList.TabIndex = 0
        '
        'chkGroupsAtEnd
        '
        Me.chkGroupsAtEnd.AutoSize = True
        Me.chkGroupsAtEnd.Location = New System.Drawing.Point(9, 289)
        Me.chkGroupsAtEnd.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkGroupsAtEnd.Name = "chkGroupsAtEnd"
        Me.chkGroupsAtEnd.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.chkGroupsAtEnd.Size = New System.Drawing.Size(239, 23)
        Me.chkGroupsAtEnd.TabIndex = 6
        Me.chkGroupsAtEnd.Text = "Display specified groups at the end of the list."
        Me.chkGroupsAtEnd.UseVisualStyleBackColor = True
        '
        'lblGroupsAtEnd
        '
        Me.lblGroupsAtEnd.AutoSize = True
        Me.lblGroupsAtEnd.BackColor = System.Drawing.SystemColors.Info
        Me.lblGroupsAtEnd.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblGroupsAtEnd.Location = New System.Drawing.Point(9, 312)
        Me.lblGroupsAtEnd.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.lblGroupsAtEnd.MaximumSize = New System.Drawing.Size(537, 0)
        Me.lblGroupsAtEnd.MinimumSize = New System.Drawing.Size(537, 0)
        Me.lblGroupsAtEnd.Name = "lblGroupsAtEnd"
        Me.lblGroupsAtEnd.Size = New System.Drawing.Size(537, 26)
        Me.lblGroupsAtEnd.TabIndex = 7
        Me.lblGroupsAtEnd.Text = "In relation to the ungrouped traits, those in specified groups will be displayed " & _
    "at the front of the list unless you specify otherwise."
        '
        'usrGroupingOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainBlock)
        Me.Name = "usrGroupingOptions"
        Me.Size = New System.Drawing.Size(555, 349)
        Me.MainBlock.ResumeLayout(False)
        Me.MainBlock.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlSpecifiedTag.ResumeLayout(False)
        Me.pnlSpecifiedValuesList.ResumeLayout(False)
        Me.pnlSpecifiedValuesList.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainBlock As MiserOptionsBlock
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblSpecifiedTag As System.Windows.Forms.Label
    Friend WithEvents pnlSpecifiedTag As System.Windows.Forms.Panel
    Friend WithEvents cmbSpecifiedTag As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSpecifiedValuesList As System.Windows.Forms.Panel
    Friend WithEvents txtSpecifiedValuesList As System.Windows.Forms.TextBox
    Friend WithEvents lblGroupsAtEnd As System.Windows.Forms.Label
    Friend WithEvents chkGroupsAtEnd As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpecifiedValuesOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblTagWarning As GCA5.MiserWarningLabel
    Friend WithEvents radGroupByTag As System.Windows.Forms.RadioButton
    Friend WithEvents radGroupByCat As System.Windows.Forms.RadioButton
    Friend WithEvents radNoGroup As System.Windows.Forms.RadioButton
    Friend WithEvents chkIncludeTagPartInHeader As System.Windows.Forms.CheckBox
    Friend WithEvents lblIncludeTagPartInHeader As System.Windows.Forms.Label

End Class
