<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewportBuilder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewportBuilder))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.pnlSurface = New System.Windows.Forms.Panel
        Me.splitSettings = New System.Windows.Forms.SplitContainer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.MiserBBCodeLabel8 = New GCA5.MiserBBCodeLabel
        Me.chkEntireList = New System.Windows.Forms.CheckBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.MiserBBCodeLabel10 = New GCA5.MiserBBCodeLabel
        Me.cmbTraitTypes = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.MiserBBCodeLabel7 = New GCA5.MiserBBCodeLabel
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.MiserBBCodeLabel6 = New GCA5.MiserBBCodeLabel
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.MiserBBCodeLabel5 = New GCA5.MiserBBCodeLabel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.MiserWarningLabel1 = New GCA5.MiserWarningLabel
        Me.lblVerification = New GCA5.MiserBBCodeLabel
        Me.MiserBBCodeLabel2 = New GCA5.MiserBBCodeLabel
        Me.txtCriteria = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlSurface.SuspendLayout()
        CType(Me.splitSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitSettings.Panel1.SuspendLayout()
        Me.splitSettings.Panel2.SuspendLayout()
        Me.splitSettings.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 6)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Description"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 6)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Use entire list"
        '
        'txtName
        '
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtName.Location = New System.Drawing.Point(0, 19)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(351, 20)
        Me.txtName.TabIndex = 0
        '
        'pnlSurface
        '
        Me.pnlSurface.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSurface.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSurface.Controls.Add(Me.splitSettings)
        Me.pnlSurface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlSurface.Location = New System.Drawing.Point(12, 12)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSurface.Size = New System.Drawing.Size(760, 462)
        Me.pnlSurface.TabIndex = 28
        '
        'splitSettings
        '
        Me.splitSettings.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSettings.Location = New System.Drawing.Point(3, 3)
        Me.splitSettings.Name = "splitSettings"
        '
        'splitSettings.Panel1
        '
        Me.splitSettings.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.splitSettings.Panel1.Controls.Add(Me.GroupBox1)
        Me.splitSettings.Panel1.Padding = New System.Windows.Forms.Padding(3)
        '
        'splitSettings.Panel2
        '
        Me.splitSettings.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.splitSettings.Panel2.Controls.Add(Me.GroupBox2)
        Me.splitSettings.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.splitSettings.Size = New System.Drawing.Size(754, 456)
        Me.splitSettings.SplitterDistance = 363
        Me.splitSettings.TabIndex = 43
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel5)
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.GroupBox1.Controls.Add(Me.Panel3)
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(357, 450)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General Settings"
        '
        'Panel5
        '
        Me.Panel5.AutoSize = True
        Me.Panel5.Controls.Add(Me.MiserBBCodeLabel8)
        Me.Panel5.Controls.Add(Me.chkEntireList)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 271)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Panel5.Size = New System.Drawing.Size(351, 62)
        Me.Panel5.TabIndex = 44
        '
        'MiserBBCodeLabel8
        '
        Me.MiserBBCodeLabel8.BackColor = System.Drawing.SystemColors.Info
        Me.MiserBBCodeLabel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserBBCodeLabel8.DrawLineRules = False
        Me.MiserBBCodeLabel8.DrawTextBounds = False
        Me.MiserBBCodeLabel8.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserBBCodeLabel8.Location = New System.Drawing.Point(0, 36)
        Me.MiserBBCodeLabel8.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserBBCodeLabel8.Name = "MiserBBCodeLabel8"
        Me.MiserBBCodeLabel8.Size = New System.Drawing.Size(351, 13)
        Me.MiserBBCodeLabel8.TabIndex = 35
        Me.MiserBBCodeLabel8.TabStop = False
        Me.MiserBBCodeLabel8.Text = "Checking this box uses the entire trait list, ignoring criteria."
        '
        'chkEntireList
        '
        Me.chkEntireList.AutoSize = True
        Me.chkEntireList.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkEntireList.Location = New System.Drawing.Point(0, 19)
        Me.chkEntireList.Name = "chkEntireList"
        Me.chkEntireList.Size = New System.Drawing.Size(351, 17)
        Me.chkEntireList.TabIndex = 4
        Me.chkEntireList.Text = "Yes, use entire list"
        Me.chkEntireList.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.AutoSize = True
        Me.Panel4.Controls.Add(Me.MiserBBCodeLabel10)
        Me.Panel4.Controls.Add(Me.cmbTraitTypes)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 218)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Panel4.Size = New System.Drawing.Size(351, 53)
        Me.Panel4.TabIndex = 43
        '
        'MiserBBCodeLabel10
        '
        Me.MiserBBCodeLabel10.BackColor = System.Drawing.SystemColors.Info
        Me.MiserBBCodeLabel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserBBCodeLabel10.DrawLineRules = False
        Me.MiserBBCodeLabel10.DrawTextBounds = False
        Me.MiserBBCodeLabel10.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserBBCodeLabel10.Location = New System.Drawing.Point(0, 40)
        Me.MiserBBCodeLabel10.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserBBCodeLabel10.Name = "MiserBBCodeLabel10"
        Me.MiserBBCodeLabel10.Size = New System.Drawing.Size(351, 13)
        Me.MiserBBCodeLabel10.TabIndex = 39
        Me.MiserBBCodeLabel10.TabStop = False
        Me.MiserBBCodeLabel10.Text = "The type of traits to show in the Viewport."
        '
        'cmbTraitTypes
        '
        Me.cmbTraitTypes.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbTraitTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTraitTypes.FormattingEnabled = True
        Me.cmbTraitTypes.Location = New System.Drawing.Point(0, 19)
        Me.cmbTraitTypes.Name = "cmbTraitTypes"
        Me.cmbTraitTypes.Size = New System.Drawing.Size(351, 21)
        Me.cmbTraitTypes.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Location = New System.Drawing.Point(0, 6)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Trait type"
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.Controls.Add(Me.MiserBBCodeLabel7)
        Me.Panel3.Controls.Add(Me.txtDescription)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 146)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Panel3.Size = New System.Drawing.Size(351, 72)
        Me.Panel3.TabIndex = 42
        '
        'MiserBBCodeLabel7
        '
        Me.MiserBBCodeLabel7.BackColor = System.Drawing.SystemColors.Info
        Me.MiserBBCodeLabel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserBBCodeLabel7.DrawLineRules = False
        Me.MiserBBCodeLabel7.DrawTextBounds = False
        Me.MiserBBCodeLabel7.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserBBCodeLabel7.Location = New System.Drawing.Point(0, 59)
        Me.MiserBBCodeLabel7.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserBBCodeLabel7.Name = "MiserBBCodeLabel7"
        Me.MiserBBCodeLabel7.Size = New System.Drawing.Size(351, 13)
        Me.MiserBBCodeLabel7.TabIndex = 34
        Me.MiserBBCodeLabel7.TabStop = False
        Me.MiserBBCodeLabel7.Text = "A short description of this Viewport."
        '
        'txtDescription
        '
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtDescription.Location = New System.Drawing.Point(0, 19)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(351, 40)
        Me.txtDescription.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.MiserBBCodeLabel6)
        Me.Panel2.Controls.Add(Me.txtLabel)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 81)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Panel2.Size = New System.Drawing.Size(351, 65)
        Me.Panel2.TabIndex = 41
        '
        'MiserBBCodeLabel6
        '
        Me.MiserBBCodeLabel6.BackColor = System.Drawing.SystemColors.Info
        Me.MiserBBCodeLabel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserBBCodeLabel6.DrawLineRules = False
        Me.MiserBBCodeLabel6.DrawTextBounds = False
        Me.MiserBBCodeLabel6.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserBBCodeLabel6.Location = New System.Drawing.Point(0, 39)
        Me.MiserBBCodeLabel6.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserBBCodeLabel6.Name = "MiserBBCodeLabel6"
        Me.MiserBBCodeLabel6.Size = New System.Drawing.Size(351, 26)
        Me.MiserBBCodeLabel6.TabIndex = 33
        Me.MiserBBCodeLabel6.TabStop = False
        Me.MiserBBCodeLabel6.Text = "This is the caption for Unified boxes or Classic tabs; to be shown in the UI. Kee" & _
            "p it very short."
        '
        'txtLabel
        '
        Me.txtLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtLabel.Location = New System.Drawing.Point(0, 19)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(351, 20)
        Me.txtLabel.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.MiserBBCodeLabel5)
        Me.Panel1.Controls.Add(Me.txtName)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Panel1.Size = New System.Drawing.Size(351, 65)
        Me.Panel1.TabIndex = 40
        '
        'MiserBBCodeLabel5
        '
        Me.MiserBBCodeLabel5.BackColor = System.Drawing.SystemColors.Info
        Me.MiserBBCodeLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserBBCodeLabel5.DrawLineRules = False
        Me.MiserBBCodeLabel5.DrawTextBounds = False
        Me.MiserBBCodeLabel5.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserBBCodeLabel5.Location = New System.Drawing.Point(0, 39)
        Me.MiserBBCodeLabel5.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserBBCodeLabel5.Name = "MiserBBCodeLabel5"
        Me.MiserBBCodeLabel5.Size = New System.Drawing.Size(351, 13)
        Me.MiserBBCodeLabel5.TabIndex = 32
        Me.MiserBBCodeLabel5.TabStop = False
        Me.MiserBBCodeLabel5.Text = "This is the name of this Viewport. It must be unique."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.MiserBBCodeLabel2)
        Me.GroupBox2.Controls.Add(Me.txtCriteria)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox2.Size = New System.Drawing.Size(381, 450)
        Me.GroupBox2.TabIndex = 42
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Selection Criteria"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.MiserWarningLabel1)
        Me.GroupBox3.Controls.Add(Me.lblVerification)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(6, 223)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(369, 221)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Validation"
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.BackColor = System.Drawing.SystemColors.Info
        Me.MiserWarningLabel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MiserWarningLabel1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserWarningLabel1.Image = My.Resources.Resources.alpha_16_watch
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(3, 202)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(363, 16)
        Me.MiserWarningLabel1.TabIndex = 41
        Me.MiserWarningLabel1.TabStop = False
        Me.MiserWarningLabel1.Text = "Your selection criteria as GCA sees it"
        '
        'lblVerification
        '
        Me.lblVerification.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblVerification.DrawLineRules = False
        Me.lblVerification.DrawTextBounds = False
        Me.lblVerification.Location = New System.Drawing.Point(3, 16)
        Me.lblVerification.Name = "lblVerification"
        Me.lblVerification.Padding = New System.Windows.Forms.Padding(3)
        Me.lblVerification.Size = New System.Drawing.Size(363, 19)
        Me.lblVerification.TabIndex = 40
        Me.lblVerification.Text = "Verification"
        '
        'MiserBBCodeLabel2
        '
        Me.MiserBBCodeLabel2.BackColor = System.Drawing.SystemColors.Info
        Me.MiserBBCodeLabel2.CausesValidation = False
        Me.MiserBBCodeLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserBBCodeLabel2.DrawLineRules = False
        Me.MiserBBCodeLabel2.DrawTextBounds = False
        Me.MiserBBCodeLabel2.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserBBCodeLabel2.Location = New System.Drawing.Point(6, 79)
        Me.MiserBBCodeLabel2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MiserBBCodeLabel2.Name = "MiserBBCodeLabel2"
        Me.MiserBBCodeLabel2.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserBBCodeLabel2.Size = New System.Drawing.Size(369, 144)
        Me.MiserBBCodeLabel2.TabIndex = 29
        Me.MiserBBCodeLabel2.TabStop = False
        Me.MiserBBCodeLabel2.Text = resources.GetString("MiserBBCodeLabel2.Text")
        '
        'txtCriteria
        '
        Me.txtCriteria.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtCriteria.Location = New System.Drawing.Point(6, 19)
        Me.txtCriteria.Multiline = True
        Me.txtCriteria.Name = "txtCriteria"
        Me.txtCriteria.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCriteria.Size = New System.Drawing.Size(369, 60)
        Me.txtCriteria.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(697, 480)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(616, 480)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 29
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmViewportBuilder
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(784, 515)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlSurface)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewportBuilder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Viewport Definition Editor"
        Me.pnlSurface.ResumeLayout(False)
        Me.splitSettings.Panel1.ResumeLayout(False)
        Me.splitSettings.Panel2.ResumeLayout(False)
        CType(Me.splitSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitSettings.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents txtCriteria As System.Windows.Forms.TextBox
    Friend WithEvents chkEntireList As System.Windows.Forms.CheckBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents MiserBBCodeLabel7 As GCA5.MiserBBCodeLabel
    Friend WithEvents MiserBBCodeLabel6 As GCA5.MiserBBCodeLabel
    Friend WithEvents MiserBBCodeLabel5 As GCA5.MiserBBCodeLabel
    Friend WithEvents MiserBBCodeLabel8 As GCA5.MiserBBCodeLabel
    Friend WithEvents MiserBBCodeLabel10 As GCA5.MiserBBCodeLabel
    Friend WithEvents cmbTraitTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblVerification As GCA5.MiserBBCodeLabel
    Friend WithEvents MiserBBCodeLabel2 As GCA5.MiserBBCodeLabel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents splitSettings As System.Windows.Forms.SplitContainer
    Friend WithEvents MiserWarningLabel1 As GCA5.MiserWarningLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
End Class
