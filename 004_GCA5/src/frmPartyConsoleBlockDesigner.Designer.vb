<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartyConsoleBlockDesigner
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartyConsoleBlockDesigner))
        Me.pnlFormBackground = New System.Windows.Forms.Panel
        Me.pnlDesignSpace = New System.Windows.Forms.Panel
        Me.splitSplitter = New System.Windows.Forms.SplitContainer
        Me.pnlSplitterPanel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnAddColumn = New System.Windows.Forms.Button
        Me.chkAttributesHorizontal = New System.Windows.Forms.CheckBox
        Me.chkAttackModes = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.pnlSplitterPanel2 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.blockVisual = New GCA5.PartyConsoleCharacterBlock
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.clrHeaderText = New GCA5.MiserColorPickerDropDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.clrHeader = New GCA5.MiserColorPickerDropDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.clrBox = New GCA5.MiserColorPickerDropDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkColBorders = New System.Windows.Forms.CheckBox
        Me.cmbBorderWidths = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.blockExplainer = New GCA5.MiserOptionsBlock
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkExplainer = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlFormBackground.SuspendLayout()
        Me.pnlDesignSpace.SuspendLayout()
        CType(Me.splitSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitSplitter.Panel1.SuspendLayout()
        Me.splitSplitter.Panel2.SuspendLayout()
        Me.splitSplitter.SuspendLayout()
        Me.pnlSplitterPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlSplitterPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFormBackground
        '
        Me.pnlFormBackground.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFormBackground.BackColor = System.Drawing.SystemColors.Window
        Me.pnlFormBackground.Controls.Add(Me.pnlDesignSpace)
        Me.pnlFormBackground.Controls.Add(Me.blockExplainer)
        Me.pnlFormBackground.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlFormBackground.Location = New System.Drawing.Point(12, 12)
        Me.pnlFormBackground.Name = "pnlFormBackground"
        Me.pnlFormBackground.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFormBackground.Size = New System.Drawing.Size(780, 661)
        Me.pnlFormBackground.TabIndex = 0
        '
        'pnlDesignSpace
        '
        Me.pnlDesignSpace.Controls.Add(Me.splitSplitter)
        Me.pnlDesignSpace.Controls.Add(Me.GroupBox1)
        Me.pnlDesignSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDesignSpace.Location = New System.Drawing.Point(3, 127)
        Me.pnlDesignSpace.Name = "pnlDesignSpace"
        Me.pnlDesignSpace.Size = New System.Drawing.Size(774, 531)
        Me.pnlDesignSpace.TabIndex = 46
        '
        'splitSplitter
        '
        Me.splitSplitter.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSplitter.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.splitSplitter.Location = New System.Drawing.Point(0, 0)
        Me.splitSplitter.Name = "splitSplitter"
        '
        'splitSplitter.Panel1
        '
        Me.splitSplitter.Panel1.Controls.Add(Me.pnlSplitterPanel1)
        '
        'splitSplitter.Panel2
        '
        Me.splitSplitter.Panel2.Controls.Add(Me.pnlSplitterPanel2)
        Me.splitSplitter.Size = New System.Drawing.Size(774, 427)
        Me.splitSplitter.SplitterDistance = 363
        Me.splitSplitter.TabIndex = 12
        '
        'pnlSplitterPanel1
        '
        Me.pnlSplitterPanel1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSplitterPanel1.Controls.Add(Me.Panel2)
        Me.pnlSplitterPanel1.Controls.Add(Me.Label2)
        Me.pnlSplitterPanel1.Controls.Add(Me.pnlContent)
        Me.pnlSplitterPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSplitterPanel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlSplitterPanel1.Location = New System.Drawing.Point(0, 0)
        Me.pnlSplitterPanel1.Name = "pnlSplitterPanel1"
        Me.pnlSplitterPanel1.Size = New System.Drawing.Size(363, 427)
        Me.pnlSplitterPanel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnAddColumn)
        Me.Panel2.Controls.Add(Me.chkAttributesHorizontal)
        Me.Panel2.Controls.Add(Me.chkAttackModes)
        Me.Panel2.Location = New System.Drawing.Point(3, 346)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(356, 80)
        Me.Panel2.TabIndex = 10
        '
        'btnAddColumn
        '
        Me.btnAddColumn.Location = New System.Drawing.Point(3, 3)
        Me.btnAddColumn.Name = "btnAddColumn"
        Me.btnAddColumn.Size = New System.Drawing.Size(75, 25)
        Me.btnAddColumn.TabIndex = 10
        Me.btnAddColumn.Text = "Add Column"
        Me.btnAddColumn.UseVisualStyleBackColor = True
        '
        'chkAttributesHorizontal
        '
        Me.chkAttributesHorizontal.Location = New System.Drawing.Point(5, 35)
        Me.chkAttributesHorizontal.Name = "chkAttributesHorizontal"
        Me.chkAttributesHorizontal.Size = New System.Drawing.Size(348, 17)
        Me.chkAttributesHorizontal.TabIndex = 13
        Me.chkAttributesHorizontal.Text = "Include attributes in a row at the top"
        Me.chkAttributesHorizontal.UseVisualStyleBackColor = True
        '
        'chkAttackModes
        '
        Me.chkAttackModes.Location = New System.Drawing.Point(5, 58)
        Me.chkAttackModes.Name = "chkAttackModes"
        Me.chkAttackModes.Size = New System.Drawing.Size(348, 17)
        Me.chkAttackModes.TabIndex = 14
        Me.chkAttackModes.Text = "Include attack modes in a row at the bottom"
        Me.chkAttackModes.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Current Design"
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlContent.Location = New System.Drawing.Point(3, 19)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(357, 321)
        Me.pnlContent.TabIndex = 9
        '
        'pnlSplitterPanel2
        '
        Me.pnlSplitterPanel2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSplitterPanel2.Controls.Add(Me.Label1)
        Me.pnlSplitterPanel2.Controls.Add(Me.Panel1)
        Me.pnlSplitterPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSplitterPanel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlSplitterPanel2.Location = New System.Drawing.Point(0, 0)
        Me.pnlSplitterPanel2.Name = "pnlSplitterPanel2"
        Me.pnlSplitterPanel2.Size = New System.Drawing.Size(407, 427)
        Me.pnlSplitterPanel2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Looks Like"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel1.Controls.Add(Me.blockVisual)
        Me.Panel1.Location = New System.Drawing.Point(3, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(401, 402)
        Me.Panel1.TabIndex = 10
        '
        'blockVisual
        '
        Me.blockVisual.BoxColor = System.Drawing.SystemColors.Info
        Me.blockVisual.ConsoleBlockData = Nothing
        Me.blockVisual.HeaderBackColor = System.Drawing.SystemColors.Info
        Me.blockVisual.HeaderForeColor = System.Drawing.SystemColors.InfoText
        Me.blockVisual.Location = New System.Drawing.Point(0, 0)
        Me.blockVisual.Name = "blockVisual"
        Me.blockVisual.ShowOptionsButton = True
        Me.blockVisual.Size = New System.Drawing.Size(160, 35)
        Me.blockVisual.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.clrHeaderText)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.clrHeader)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.clrBox)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkColBorders)
        Me.GroupBox1.Controls.Add(Me.cmbBorderWidths)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 427)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(774, 104)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General Properties"
        '
        'clrHeaderText
        '
        Me.clrHeaderText.Color = System.Drawing.Color.Black
        Me.clrHeaderText.Location = New System.Drawing.Point(112, 73)
        Me.clrHeaderText.Name = "clrHeaderText"
        Me.clrHeaderText.Size = New System.Drawing.Size(184, 21)
        Me.clrHeaderText.TabIndex = 22
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(5, 73)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(101, 21)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Header text color"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clrHeader
        '
        Me.clrHeader.Color = System.Drawing.Color.Black
        Me.clrHeader.Location = New System.Drawing.Point(112, 46)
        Me.clrHeader.Name = "clrHeader"
        Me.clrHeader.Size = New System.Drawing.Size(184, 21)
        Me.clrHeader.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(5, 46)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(101, 21)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Header color"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clrBox
        '
        Me.clrBox.Color = System.Drawing.Color.Black
        Me.clrBox.Location = New System.Drawing.Point(113, 19)
        Me.clrBox.Name = "clrBox"
        Me.clrBox.Size = New System.Drawing.Size(184, 21)
        Me.clrBox.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 19)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 21)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Box color"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(332, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 21)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Block border widths"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkColBorders
        '
        Me.chkColBorders.AutoSize = True
        Me.chkColBorders.Location = New System.Drawing.Point(439, 49)
        Me.chkColBorders.Name = "chkColBorders"
        Me.chkColBorders.Size = New System.Drawing.Size(44, 17)
        Me.chkColBorders.TabIndex = 16
        Me.chkColBorders.Text = "Yes"
        Me.chkColBorders.UseVisualStyleBackColor = True
        '
        'cmbBorderWidths
        '
        Me.cmbBorderWidths.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderWidths.FormattingEnabled = True
        Me.cmbBorderWidths.Items.AddRange(New Object() {"None", "Fine", "Narrow", "Standard", "Wide", "Jumbo"})
        Me.cmbBorderWidths.Location = New System.Drawing.Point(439, 19)
        Me.cmbBorderWidths.Name = "cmbBorderWidths"
        Me.cmbBorderWidths.Size = New System.Drawing.Size(86, 21)
        Me.cmbBorderWidths.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(332, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 17)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Column borders"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label4)
        Me.blockExplainer.Controls.Add(Me.Label5)
        Me.blockExplainer.Controls.Add(Me.Label7)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Location = New System.Drawing.Point(3, 3)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Size = New System.Drawing.Size(774, 124)
        Me.blockExplainer.TabIndex = 45
        Me.blockExplainer.Title = "Using This Dialog"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label4.Location = New System.Drawing.Point(9, 22)
        Me.Label4.MaximumSize = New System.Drawing.Size(756, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(756, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(756, 32)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label5.Location = New System.Drawing.Point(9, 54)
        Me.Label5.MaximumSize = New System.Drawing.Size(756, 0)
        Me.Label5.MinimumSize = New System.Drawing.Size(756, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label5.Size = New System.Drawing.Size(756, 19)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "The panel on the right shows you what the character card looks like using your cu" & _
            "rrent design and the current character."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label7.Location = New System.Drawing.Point(9, 73)
        Me.Label7.MaximumSize = New System.Drawing.Size(756, 0)
        Me.Label7.MinimumSize = New System.Drawing.Size(756, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label7.Size = New System.Drawing.Size(756, 19)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Settings that affect all the columns or all the blocks are in the bottom panel."
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 95)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(717, 679)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(636, 679)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmPartyConsoleBlockDesigner
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(804, 714)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlFormBackground)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPartyConsoleBlockDesigner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Character Card Designer"
        Me.pnlFormBackground.ResumeLayout(False)
        Me.pnlDesignSpace.ResumeLayout(False)
        Me.splitSplitter.Panel1.ResumeLayout(False)
        Me.splitSplitter.Panel2.ResumeLayout(False)
        CType(Me.splitSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitSplitter.ResumeLayout(False)
        Me.pnlSplitterPanel1.ResumeLayout(False)
        Me.pnlSplitterPanel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.pnlSplitterPanel2.ResumeLayout(False)
        Me.pnlSplitterPanel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlFormBackground As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents blockExplainer As MiserOptionsBlock
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDesignSpace As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents splitSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlSplitterPanel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlSplitterPanel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidths As System.Windows.Forms.ComboBox
    Friend WithEvents chkColBorders As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents clrHeaderText As MiserColorPickerDropDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents clrHeader As MiserColorPickerDropDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents clrBox As MiserColorPickerDropDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkAttackModes As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttributesHorizontal As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddColumn As System.Windows.Forms.Button
    Friend WithEvents blockVisual As GCA5.PartyConsoleCharacterBlock
End Class
