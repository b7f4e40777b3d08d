<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTemplateOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTemplateOptions))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.pnlOptions = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.txtCategory = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlErrors = New System.Windows.Forms.Panel()
        Me.MiserOptionsBlock1 = New GCA5.MiserOptionsBlock()
        Me.chkOwns = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkLocks = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkHides = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MiserOptionsBlock2 = New GCA5.MiserOptionsBlock()
        Me.chkIncludeBody = New System.Windows.Forms.CheckBox()
        Me.bblBody = New GCA5.MiserBBCodeLabel()
        Me.chkIncludeHitTable = New System.Windows.Forms.CheckBox()
        Me.bblHitTable = New GCA5.MiserBBCodeLabel()
        Me.Errors = New GCA5.usrErrorLister()
        Me.pnlContent.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlErrors.SuspendLayout()
        Me.MiserOptionsBlock1.SuspendLayout()
        Me.MiserOptionsBlock2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(348, 500)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 42
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(267, 500)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 41
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.pnlOptions)
        Me.pnlContent.Controls.Add(Me.pnlTop)
        Me.pnlContent.Controls.Add(Me.pnlErrors)
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(12, 12)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(411, 482)
        Me.pnlContent.TabIndex = 43
        '
        'pnlOptions
        '
        Me.pnlOptions.AutoScroll = True
        Me.pnlOptions.Controls.Add(Me.MiserOptionsBlock1)
        Me.pnlOptions.Controls.Add(Me.MiserOptionsBlock2)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOptions.Location = New System.Drawing.Point(0, 62)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(411, 384)
        Me.pnlOptions.TabIndex = 49
        '
        'pnlTop
        '
        Me.pnlTop.AutoSize = True
        Me.pnlTop.Controls.Add(Me.txtCategory)
        Me.pnlTop.Controls.Add(Me.Label5)
        Me.pnlTop.Controls.Add(Me.txtName)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlTop.Size = New System.Drawing.Size(411, 62)
        Me.pnlTop.TabIndex = 0
        '
        'txtCategory
        '
        Me.txtCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCategory.Location = New System.Drawing.Point(96, 34)
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.Size = New System.Drawing.Size(307, 20)
        Me.txtCategory.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Category"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(96, 8)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(307, 20)
        Me.txtName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Template Name"
        '
        'pnlErrors
        '
        Me.pnlErrors.Controls.Add(Me.Errors)
        Me.pnlErrors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlErrors.Location = New System.Drawing.Point(0, 446)
        Me.pnlErrors.Name = "pnlErrors"
        Me.pnlErrors.Size = New System.Drawing.Size(411, 36)
        Me.pnlErrors.TabIndex = 50
        Me.pnlErrors.Visible = False
        '
        'MiserOptionsBlock1
        '
        Me.MiserOptionsBlock1.BoxColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock1.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock1.Controls.Add(Me.chkOwns)
        Me.MiserOptionsBlock1.Controls.Add(Me.Label2)
        Me.MiserOptionsBlock1.Controls.Add(Me.chkLocks)
        Me.MiserOptionsBlock1.Controls.Add(Me.Label3)
        Me.MiserOptionsBlock1.Controls.Add(Me.chkHides)
        Me.MiserOptionsBlock1.Controls.Add(Me.Label4)
        Me.MiserOptionsBlock1.Image = Nothing
        Me.MiserOptionsBlock1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserOptionsBlock1.Location = New System.Drawing.Point(3, 3)
        Me.MiserOptionsBlock1.Name = "MiserOptionsBlock1"
        Me.MiserOptionsBlock1.Prompt = "These options affect how the user sees your template, and its component parts, af" & _
            "ter it is added to the character."
        Me.MiserOptionsBlock1.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock1.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock1.ScaleImage = False
        Me.MiserOptionsBlock1.ShowImage = False
        Me.MiserOptionsBlock1.Size = New System.Drawing.Size(383, 328)
        Me.MiserOptionsBlock1.SubduedTitle = True
        Me.MiserOptionsBlock1.TabIndex = 0
        Me.MiserOptionsBlock1.Title = "Function"
        Me.MiserOptionsBlock1.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock1.TitleForeColor = System.Drawing.Color.Black
        '
        'chkOwns
        '
        Me.chkOwns.AutoSize = True
        Me.chkOwns.Location = New System.Drawing.Point(9, 61)
        Me.chkOwns.Name = "chkOwns"
        Me.chkOwns.Size = New System.Drawing.Size(157, 17)
        Me.chkOwns.TabIndex = 0
        Me.chkOwns.Text = "Racial template or meta-trait"
        Me.chkOwns.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Info
        Me.Label2.Location = New System.Drawing.Point(9, 81)
        Me.Label2.MaximumSize = New System.Drawing.Size(365, 0)
        Me.Label2.MinimumSize = New System.Drawing.Size(365, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(365, 65)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'chkLocks
        '
        Me.chkLocks.AutoSize = True
        Me.chkLocks.Location = New System.Drawing.Point(9, 149)
        Me.chkLocks.Name = "chkLocks"
        Me.chkLocks.Size = New System.Drawing.Size(188, 17)
        Me.chkLocks.TabIndex = 2
        Me.chkLocks.Text = "Component traits can't be modified"
        Me.chkLocks.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Info
        Me.Label3.Location = New System.Drawing.Point(9, 169)
        Me.Label3.MaximumSize = New System.Drawing.Size(365, 0)
        Me.Label3.MinimumSize = New System.Drawing.Size(365, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(365, 65)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'chkHides
        '
        Me.chkHides.AutoSize = True
        Me.chkHides.Location = New System.Drawing.Point(9, 237)
        Me.chkHides.Name = "chkHides"
        Me.chkHides.Size = New System.Drawing.Size(158, 17)
        Me.chkHides.TabIndex = 4
        Me.chkHides.Text = "Component traits are hidden"
        Me.chkHides.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Info
        Me.Label4.Location = New System.Drawing.Point(9, 257)
        Me.Label4.MaximumSize = New System.Drawing.Size(365, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(365, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(365, 65)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'MiserOptionsBlock2
        '
        Me.MiserOptionsBlock2.BoxColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock2.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock2.Controls.Add(Me.chkIncludeBody)
        Me.MiserOptionsBlock2.Controls.Add(Me.bblBody)
        Me.MiserOptionsBlock2.Controls.Add(Me.chkIncludeHitTable)
        Me.MiserOptionsBlock2.Controls.Add(Me.bblHitTable)
        Me.MiserOptionsBlock2.Image = Nothing
        Me.MiserOptionsBlock2.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserOptionsBlock2.Location = New System.Drawing.Point(3, 337)
        Me.MiserOptionsBlock2.Name = "MiserOptionsBlock2"
        Me.MiserOptionsBlock2.Prompt = "If you are creating a racial template, you might want to include these features f" & _
            "rom the character you are exporting."
        Me.MiserOptionsBlock2.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock2.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock2.ScaleImage = False
        Me.MiserOptionsBlock2.ShowImage = False
        Me.MiserOptionsBlock2.Size = New System.Drawing.Size(383, 150)
        Me.MiserOptionsBlock2.SubduedTitle = True
        Me.MiserOptionsBlock2.TabIndex = 1
        Me.MiserOptionsBlock2.Title = "Extras"
        Me.MiserOptionsBlock2.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock2.TitleForeColor = System.Drawing.Color.Black
        '
        'chkIncludeBody
        '
        Me.chkIncludeBody.AutoSize = True
        Me.chkIncludeBody.Location = New System.Drawing.Point(9, 61)
        Me.chkIncludeBody.Name = "chkIncludeBody"
        Me.chkIncludeBody.Size = New System.Drawing.Size(110, 17)
        Me.chkIncludeBody.TabIndex = 2
        Me.chkIncludeBody.Text = "Include body type"
        Me.chkIncludeBody.UseVisualStyleBackColor = True
        '
        'bblBody
        '
        Me.bblBody.AccessibleName = "Current: Humanoid"
        Me.bblBody.BackColor = System.Drawing.SystemColors.Info
        Me.bblBody.DrawLineRules = False
        Me.bblBody.DrawTextBounds = False
        Me.bblBody.ForeColor = System.Drawing.SystemColors.InfoText
        Me.bblBody.Location = New System.Drawing.Point(9, 84)
        Me.bblBody.Name = "bblBody"
        Me.bblBody.ParagraphExtraSpace = 0
        Me.bblBody.ParagraphSpacingFactor = 1.5!
        Me.bblBody.Size = New System.Drawing.Size(365, 14)
        Me.bblBody.TabIndex = 1
        Me.bblBody.TabSpacing = 15
        Me.bblBody.Text = "Current: [b]Humanoid[/b]"
        '
        'chkIncludeHitTable
        '
        Me.chkIncludeHitTable.AutoSize = True
        Me.chkIncludeHitTable.Location = New System.Drawing.Point(9, 104)
        Me.chkIncludeHitTable.Name = "chkIncludeHitTable"
        Me.chkIncludeHitTable.Size = New System.Drawing.Size(141, 17)
        Me.chkIncludeHitTable.TabIndex = 3
        Me.chkIncludeHitTable.Text = "Include hit location table"
        Me.chkIncludeHitTable.UseVisualStyleBackColor = True
        '
        'bblHitTable
        '
        Me.bblHitTable.AccessibleName = "Current: Humanoid"
        Me.bblHitTable.BackColor = System.Drawing.SystemColors.Info
        Me.bblHitTable.DrawLineRules = False
        Me.bblHitTable.DrawTextBounds = False
        Me.bblHitTable.ForeColor = System.Drawing.SystemColors.InfoText
        Me.bblHitTable.Location = New System.Drawing.Point(9, 127)
        Me.bblHitTable.Name = "bblHitTable"
        Me.bblHitTable.ParagraphExtraSpace = 0
        Me.bblHitTable.ParagraphSpacingFactor = 1.5!
        Me.bblHitTable.Size = New System.Drawing.Size(365, 14)
        Me.bblHitTable.TabIndex = 4
        Me.bblHitTable.TabSpacing = 15
        Me.bblHitTable.Text = "Current: [b]Humanoid[/b]"
        '
        'Errors
        '
        Me.Errors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Errors.Location = New System.Drawing.Point(0, 0)
        Me.Errors.Name = "Errors"
        Me.Errors.Size = New System.Drawing.Size(411, 36)
        Me.Errors.TabIndex = 0
        Me.Errors.Visible = False
        '
        'frmTemplateOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(435, 535)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTemplateOptions"
        Me.Text = "Template Options"
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlErrors.ResumeLayout(False)
        Me.MiserOptionsBlock1.ResumeLayout(False)
        Me.MiserOptionsBlock1.PerformLayout()
        Me.MiserOptionsBlock2.ResumeLayout(False)
        Me.MiserOptionsBlock2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents MiserOptionsBlock1 As GCA5.MiserOptionsBlock
    Friend WithEvents chkOwns As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkLocks As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkHides As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlOptions As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MiserOptionsBlock2 As GCA5.MiserOptionsBlock
    Friend WithEvents chkIncludeBody As System.Windows.Forms.CheckBox
    Friend WithEvents bblBody As GCA5.MiserBBCodeLabel
    Friend WithEvents chkIncludeHitTable As System.Windows.Forms.CheckBox
    Friend WithEvents bblHitTable As GCA5.MiserBBCodeLabel
    Friend WithEvents pnlErrors As System.Windows.Forms.Panel
    Friend WithEvents Errors As GCA5.usrErrorLister
    Friend WithEvents txtCategory As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
