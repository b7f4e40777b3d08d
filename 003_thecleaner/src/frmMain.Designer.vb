<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnOkay = New System.Windows.Forms.Button()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.pnlProgramDataButtons = New System.Windows.Forms.Panel()
        Me.lblProgramDataExists = New MiserAutoHeightLabel()
        Me.btnCleanProgramData = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtProgramDataFolder = New System.Windows.Forms.TextBox()
        Me.MiserAutoHeightLabel6 = New MiserAutoHeightLabel()
        Me.MiserAutoHeightLabel3 = New MiserAutoHeightLabel()
        Me.lblSpacer2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pnlUserDataButtons = New System.Windows.Forms.Panel()
        Me.lblUserDataExists = New MiserAutoHeightLabel()
        Me.btnCleanUserData = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtUserDataFolder = New System.Windows.Forms.TextBox()
        Me.MiserAutoHeightLabel5 = New MiserAutoHeightLabel()
        Me.MiserAutoHeightLabel2 = New MiserAutoHeightLabel()
        Me.lblSpacer1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblProgramFolderExists = New MiserAutoHeightLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtProgramFolder = New System.Windows.Forms.TextBox()
        Me.MiserAutoHeightLabel1 = New MiserAutoHeightLabel()
        Me.lblSpacer3 = New System.Windows.Forms.Label()
        Me.pnlExplainer = New System.Windows.Forms.Panel()
        Me.lblExplainer2 = New MiserAutoHeightLabel()
        Me.lblExplainer1 = New MiserAutoHeightLabel()
        Me.pnlContent.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlProgramDataButtons.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlUserDataButtons.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOkay
        '
        Me.btnOkay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOkay.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOkay.Location = New System.Drawing.Point(671, 619)
        Me.btnOkay.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.Size = New System.Drawing.Size(100, 28)
        Me.btnOkay.TabIndex = 3
        Me.btnOkay.Text = "&Close"
        Me.btnOkay.UseVisualStyleBackColor = True
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.GroupBox3)
        Me.pnlContent.Controls.Add(Me.lblSpacer2)
        Me.pnlContent.Controls.Add(Me.GroupBox2)
        Me.pnlContent.Controls.Add(Me.lblSpacer1)
        Me.pnlContent.Controls.Add(Me.GroupBox1)
        Me.pnlContent.Controls.Add(Me.lblSpacer3)
        Me.pnlContent.Controls.Add(Me.pnlExplainer)
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(13, 13)
        Me.pnlContent.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Padding = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.pnlContent.Size = New System.Drawing.Size(758, 598)
        Me.pnlContent.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.AutoSize = True
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.pnlProgramDataButtons)
        Me.GroupBox3.Controls.Add(Me.Panel3)
        Me.GroupBox3.Controls.Add(Me.MiserAutoHeightLabel6)
        Me.GroupBox3.Controls.Add(Me.MiserAutoHeightLabel3)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(8, 386)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(742, 138)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Program Data Folder"
        '
        'pnlProgramDataButtons
        '
        Me.pnlProgramDataButtons.AutoSize = True
        Me.pnlProgramDataButtons.BackColor = System.Drawing.SystemColors.Window
        Me.pnlProgramDataButtons.Controls.Add(Me.lblProgramDataExists)
        Me.pnlProgramDataButtons.Controls.Add(Me.btnCleanProgramData)
        Me.pnlProgramDataButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgramDataButtons.Location = New System.Drawing.Point(3, 105)
        Me.pnlProgramDataButtons.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlProgramDataButtons.Name = "pnlProgramDataButtons"
        Me.pnlProgramDataButtons.Padding = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.pnlProgramDataButtons.Size = New System.Drawing.Size(736, 30)
        Me.pnlProgramDataButtons.TabIndex = 23
        '
        'lblProgramDataExists
        '
        Me.lblProgramDataExists.BackColor = System.Drawing.SystemColors.Window
        Me.lblProgramDataExists.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramDataExists.Location = New System.Drawing.Point(0, 3)
        Me.lblProgramDataExists.Margin = New System.Windows.Forms.Padding(4)
        Me.lblProgramDataExists.Name = "lblProgramDataExists"
        Me.lblProgramDataExists.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.lblProgramDataExists.Size = New System.Drawing.Size(541, 24)
        Me.lblProgramDataExists.TabIndex = 19
        Me.lblProgramDataExists.Text = "This folder exists."
        '
        'btnCleanProgramData
        '
        Me.btnCleanProgramData.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCleanProgramData.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCleanProgramData.Location = New System.Drawing.Point(541, 3)
        Me.btnCleanProgramData.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCleanProgramData.Name = "btnCleanProgramData"
        Me.btnCleanProgramData.Size = New System.Drawing.Size(192, 24)
        Me.btnCleanProgramData.TabIndex = 0
        Me.btnCleanProgramData.Text = "Remove All Program Data"
        Me.btnCleanProgramData.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.BackColor = System.Drawing.SystemColors.Window
        Me.Panel3.Controls.Add(Me.txtProgramDataFolder)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 77)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel3.Size = New System.Drawing.Size(736, 28)
        Me.Panel3.TabIndex = 27
        '
        'txtProgramDataFolder
        '
        Me.txtProgramDataFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgramDataFolder.Location = New System.Drawing.Point(3, 3)
        Me.txtProgramDataFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtProgramDataFolder.Name = "txtProgramDataFolder"
        Me.txtProgramDataFolder.ReadOnly = True
        Me.txtProgramDataFolder.Size = New System.Drawing.Size(730, 22)
        Me.txtProgramDataFolder.TabIndex = 11
        Me.txtProgramDataFolder.Text = "Program\Folder"
        '
        'MiserAutoHeightLabel6
        '
        Me.MiserAutoHeightLabel6.BackColor = System.Drawing.SystemColors.Window
        Me.MiserAutoHeightLabel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel6.Location = New System.Drawing.Point(3, 55)
        Me.MiserAutoHeightLabel6.Name = "MiserAutoHeightLabel6"
        Me.MiserAutoHeightLabel6.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.MiserAutoHeightLabel6.Size = New System.Drawing.Size(736, 22)
        Me.MiserAutoHeightLabel6.TabIndex = 24
        Me.MiserAutoHeightLabel6.Text = "Your own personal data, such as characters and libraries, is stored in Documents." &
    " You'll have to clear that out yourself."
        '
        'MiserAutoHeightLabel3
        '
        Me.MiserAutoHeightLabel3.BackColor = System.Drawing.SystemColors.Window
        Me.MiserAutoHeightLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel3.Location = New System.Drawing.Point(3, 18)
        Me.MiserAutoHeightLabel3.Name = "MiserAutoHeightLabel3"
        Me.MiserAutoHeightLabel3.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.MiserAutoHeightLabel3.Size = New System.Drawing.Size(736, 37)
        Me.MiserAutoHeightLabel3.TabIndex = 16
        Me.MiserAutoHeightLabel3.Text = resources.GetString("MiserAutoHeightLabel3.Text")
        '
        'lblSpacer2
        '
        Me.lblSpacer2.AutoSize = True
        Me.lblSpacer2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblSpacer2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer2.Location = New System.Drawing.Point(8, 370)
        Me.lblSpacer2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSpacer2.Name = "lblSpacer2"
        Me.lblSpacer2.Size = New System.Drawing.Size(11, 16)
        Me.lblSpacer2.TabIndex = 22
        Me.lblSpacer2.Text = " "
        '
        'GroupBox2
        '
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.pnlUserDataButtons)
        Me.GroupBox2.Controls.Add(Me.Panel2)
        Me.GroupBox2.Controls.Add(Me.MiserAutoHeightLabel5)
        Me.GroupBox2.Controls.Add(Me.MiserAutoHeightLabel2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(8, 218)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(742, 152)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "User Data Folder"
        '
        'pnlUserDataButtons
        '
        Me.pnlUserDataButtons.AutoSize = True
        Me.pnlUserDataButtons.BackColor = System.Drawing.SystemColors.Window
        Me.pnlUserDataButtons.Controls.Add(Me.lblUserDataExists)
        Me.pnlUserDataButtons.Controls.Add(Me.btnCleanUserData)
        Me.pnlUserDataButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUserDataButtons.Location = New System.Drawing.Point(3, 119)
        Me.pnlUserDataButtons.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlUserDataButtons.Name = "pnlUserDataButtons"
        Me.pnlUserDataButtons.Padding = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.pnlUserDataButtons.Size = New System.Drawing.Size(736, 30)
        Me.pnlUserDataButtons.TabIndex = 24
        '
        'lblUserDataExists
        '
        Me.lblUserDataExists.BackColor = System.Drawing.SystemColors.Window
        Me.lblUserDataExists.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUserDataExists.Location = New System.Drawing.Point(0, 3)
        Me.lblUserDataExists.Margin = New System.Windows.Forms.Padding(4)
        Me.lblUserDataExists.Name = "lblUserDataExists"
        Me.lblUserDataExists.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.lblUserDataExists.Size = New System.Drawing.Size(541, 24)
        Me.lblUserDataExists.TabIndex = 20
        Me.lblUserDataExists.Text = "This folder exists."
        '
        'btnCleanUserData
        '
        Me.btnCleanUserData.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCleanUserData.Location = New System.Drawing.Point(541, 3)
        Me.btnCleanUserData.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCleanUserData.Name = "btnCleanUserData"
        Me.btnCleanUserData.Size = New System.Drawing.Size(192, 24)
        Me.btnCleanUserData.TabIndex = 0
        Me.btnCleanUserData.Text = "Remove All User Data"
        Me.btnCleanUserData.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.Panel2.Controls.Add(Me.txtUserDataFolder)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 91)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.Size = New System.Drawing.Size(736, 28)
        Me.Panel2.TabIndex = 26
        '
        'txtUserDataFolder
        '
        Me.txtUserDataFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtUserDataFolder.Location = New System.Drawing.Point(3, 3)
        Me.txtUserDataFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUserDataFolder.Name = "txtUserDataFolder"
        Me.txtUserDataFolder.ReadOnly = True
        Me.txtUserDataFolder.Size = New System.Drawing.Size(730, 22)
        Me.txtUserDataFolder.TabIndex = 11
        Me.txtUserDataFolder.Text = "Program\Folder"
        '
        'MiserAutoHeightLabel5
        '
        Me.MiserAutoHeightLabel5.BackColor = System.Drawing.SystemColors.Window
        Me.MiserAutoHeightLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel5.Location = New System.Drawing.Point(3, 40)
        Me.MiserAutoHeightLabel5.Name = "MiserAutoHeightLabel5"
        Me.MiserAutoHeightLabel5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.MiserAutoHeightLabel5.Size = New System.Drawing.Size(736, 51)
        Me.MiserAutoHeightLabel5.TabIndex = 25
        Me.MiserAutoHeightLabel5.Text = resources.GetString("MiserAutoHeightLabel5.Text")
        '
        'MiserAutoHeightLabel2
        '
        Me.MiserAutoHeightLabel2.BackColor = System.Drawing.SystemColors.Window
        Me.MiserAutoHeightLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel2.Location = New System.Drawing.Point(3, 18)
        Me.MiserAutoHeightLabel2.Name = "MiserAutoHeightLabel2"
        Me.MiserAutoHeightLabel2.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.MiserAutoHeightLabel2.Size = New System.Drawing.Size(736, 22)
        Me.MiserAutoHeightLabel2.TabIndex = 14
        Me.MiserAutoHeightLabel2.Text = "This is the folder where your settings and preferences are stored."
        '
        'lblSpacer1
        '
        Me.lblSpacer1.AutoSize = True
        Me.lblSpacer1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblSpacer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer1.Location = New System.Drawing.Point(8, 202)
        Me.lblSpacer1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSpacer1.Name = "lblSpacer1"
        Me.lblSpacer1.Size = New System.Drawing.Size(11, 16)
        Me.lblSpacer1.TabIndex = 21
        Me.lblSpacer1.Text = " "
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.lblProgramFolderExists)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.MiserAutoHeightLabel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(8, 109)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(742, 93)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Program Folder"
        '
        'lblProgramFolderExists
        '
        Me.lblProgramFolderExists.BackColor = System.Drawing.SystemColors.Window
        Me.lblProgramFolderExists.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramFolderExists.Location = New System.Drawing.Point(3, 68)
        Me.lblProgramFolderExists.Margin = New System.Windows.Forms.Padding(4)
        Me.lblProgramFolderExists.Name = "lblProgramFolderExists"
        Me.lblProgramFolderExists.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblProgramFolderExists.Size = New System.Drawing.Size(736, 22)
        Me.lblProgramFolderExists.TabIndex = 20
        Me.lblProgramFolderExists.Text = "This folder exists."
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.txtProgramFolder)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(736, 28)
        Me.Panel1.TabIndex = 21
        '
        'txtProgramFolder
        '
        Me.txtProgramFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgramFolder.Location = New System.Drawing.Point(3, 3)
        Me.txtProgramFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtProgramFolder.Name = "txtProgramFolder"
        Me.txtProgramFolder.ReadOnly = True
        Me.txtProgramFolder.Size = New System.Drawing.Size(730, 22)
        Me.txtProgramFolder.TabIndex = 11
        Me.txtProgramFolder.Text = "Program\Folder"
        '
        'MiserAutoHeightLabel1
        '
        Me.MiserAutoHeightLabel1.BackColor = System.Drawing.SystemColors.Window
        Me.MiserAutoHeightLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel1.Location = New System.Drawing.Point(3, 18)
        Me.MiserAutoHeightLabel1.Name = "MiserAutoHeightLabel1"
        Me.MiserAutoHeightLabel1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.MiserAutoHeightLabel1.Size = New System.Drawing.Size(736, 22)
        Me.MiserAutoHeightLabel1.TabIndex = 13
        Me.MiserAutoHeightLabel1.Text = "This is the folder from which the program was launched, and should be the same as" &
    " where GCA is installed."
        '
        'lblSpacer3
        '
        Me.lblSpacer3.AutoSize = True
        Me.lblSpacer3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblSpacer3.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer3.Location = New System.Drawing.Point(8, 93)
        Me.lblSpacer3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSpacer3.Name = "lblSpacer3"
        Me.lblSpacer3.Size = New System.Drawing.Size(11, 16)
        Me.lblSpacer3.TabIndex = 24
        Me.lblSpacer3.Text = " "
        '
        'pnlExplainer
        '
        Me.pnlExplainer.AutoSize = True
        Me.pnlExplainer.BackColor = System.Drawing.Color.Green
        Me.pnlExplainer.Controls.Add(Me.lblExplainer2)
        Me.pnlExplainer.Controls.Add(Me.lblExplainer1)
        Me.pnlExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExplainer.Location = New System.Drawing.Point(8, 7)
        Me.pnlExplainer.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlExplainer.Name = "pnlExplainer"
        Me.pnlExplainer.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlExplainer.Size = New System.Drawing.Size(742, 86)
        Me.pnlExplainer.TabIndex = 23
        '
        'lblExplainer2
        '
        Me.lblExplainer2.BackColor = System.Drawing.SystemColors.Window
        Me.lblExplainer2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblExplainer2.Location = New System.Drawing.Point(4, 28)
        Me.lblExplainer2.Name = "lblExplainer2"
        Me.lblExplainer2.Padding = New System.Windows.Forms.Padding(3)
        Me.lblExplainer2.Size = New System.Drawing.Size(734, 54)
        Me.lblExplainer2.TabIndex = 27
        Me.lblExplainer2.Text = resources.GetString("lblExplainer2.Text")
        '
        'lblExplainer1
        '
        Me.lblExplainer1.BackColor = System.Drawing.SystemColors.Window
        Me.lblExplainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblExplainer1.Location = New System.Drawing.Point(4, 4)
        Me.lblExplainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.lblExplainer1.Name = "lblExplainer1"
        Me.lblExplainer1.Padding = New System.Windows.Forms.Padding(4)
        Me.lblExplainer1.Size = New System.Drawing.Size(734, 24)
        Me.lblExplainer1.TabIndex = 26
        Me.lblExplainer1.Text = "This program allows you to remove the folders and data that GCA creates in specia" &
    "lty areas of your system."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOkay
        Me.ClientSize = New System.Drawing.Size(784, 661)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.btnOkay)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "The Cleaner"
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.pnlProgramDataButtons.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlUserDataButtons.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlExplainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents txtProgramFolder As System.Windows.Forms.TextBox
    Friend WithEvents MiserAutoHeightLabel1 As MiserAutoHeightLabel
    Friend WithEvents MiserAutoHeightLabel2 As MiserAutoHeightLabel
    Friend WithEvents MiserAutoHeightLabel3 As MiserAutoHeightLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSpacer2 As System.Windows.Forms.Label
    Friend WithEvents lblSpacer1 As System.Windows.Forms.Label
    Friend WithEvents pnlProgramDataButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCleanProgramData As System.Windows.Forms.Button
    Friend WithEvents pnlUserDataButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCleanUserData As System.Windows.Forms.Button
    Friend WithEvents MiserAutoHeightLabel6 As MiserAutoHeightLabel
    Friend WithEvents MiserAutoHeightLabel5 As MiserAutoHeightLabel
    Friend WithEvents lblSpacer3 As System.Windows.Forms.Label
    Friend WithEvents pnlExplainer As System.Windows.Forms.Panel
    Friend WithEvents lblExplainer1 As MiserAutoHeightLabel
    Friend WithEvents lblExplainer2 As MiserAutoHeightLabel
    Friend WithEvents lblProgramFolderExists As MiserAutoHeightLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtUserDataFolder As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents txtProgramDataFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblProgramDataExists As MiserAutoHeightLabel
    Friend WithEvents lblUserDataExists As MiserAutoHeightLabel

End Class
