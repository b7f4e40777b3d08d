<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveBody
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaveBody))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtDestFile = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.UsrWarningLabel2 = New GCA5.MiserWarningLabel()
        Me.UsrWarningLabel4 = New GCA5.MiserWarningLabel()
        Me.UsrWarningLabel3 = New GCA5.MiserWarningLabel()
        Me.UsrWarningLabel1 = New GCA5.MiserWarningLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBodyName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ErrorLister = New GCA5.usrErrorLister()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(368, 346)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(287, 346)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(431, 329)
        Me.Panel1.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnBrowse)
        Me.GroupBox3.Controls.Add(Me.txtDestFile)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 272)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(419, 48)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Where It's Being Saved"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Image = Global.GCA5.My.Resources.Resources.alpha_16_open
        Me.btnBrowse.Location = New System.Drawing.Point(338, 17)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnBrowse, "Find the book file where this body will be saved.")
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtDestFile
        '
        Me.txtDestFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestFile.Location = New System.Drawing.Point(6, 19)
        Me.txtDestFile.Name = "txtDestFile"
        Me.txtDestFile.ReadOnly = True
        Me.txtDestFile.Size = New System.Drawing.Size(326, 20)
        Me.txtDestFile.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.UsrWarningLabel2)
        Me.GroupBox2.Controls.Add(Me.UsrWarningLabel4)
        Me.GroupBox2.Controls.Add(Me.UsrWarningLabel3)
        Me.GroupBox2.Controls.Add(Me.UsrWarningLabel1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 146)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(419, 120)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "What's Being Saved"
        '
        'UsrWarningLabel2
        '
        Me.UsrWarningLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsrWarningLabel2.Image = Global.GCA5.My.Resources.Resources.alpha_16_blank
        Me.UsrWarningLabel2.Location = New System.Drawing.Point(3, 92)
        Me.UsrWarningLabel2.Name = "UsrWarningLabel2"
        Me.UsrWarningLabel2.Padding = New System.Windows.Forms.Padding(3)
        Me.UsrWarningLabel2.ScaleImage = False
        Me.UsrWarningLabel2.Size = New System.Drawing.Size(413, 22)
        Me.UsrWarningLabel2.TabIndex = 7
        Me.UsrWarningLabel2.Text = "This associates the current image with the custom body type."
        '
        'UsrWarningLabel4
        '
        Me.UsrWarningLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsrWarningLabel4.Image = Global.GCA5.My.Resources.Resources.alpha_16_pin_blue
        Me.UsrWarningLabel4.Location = New System.Drawing.Point(3, 70)
        Me.UsrWarningLabel4.Name = "UsrWarningLabel4"
        Me.UsrWarningLabel4.Padding = New System.Windows.Forms.Padding(3)
        Me.UsrWarningLabel4.ScaleImage = False
        Me.UsrWarningLabel4.Size = New System.Drawing.Size(413, 22)
        Me.UsrWarningLabel4.TabIndex = 6
        Me.UsrWarningLabel4.Text = "Image File Association"
        '
        'UsrWarningLabel3
        '
        Me.UsrWarningLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsrWarningLabel3.Image = Global.GCA5.My.Resources.Resources.alpha_16_blank
        Me.UsrWarningLabel3.Location = New System.Drawing.Point(3, 38)
        Me.UsrWarningLabel3.Name = "UsrWarningLabel3"
        Me.UsrWarningLabel3.Padding = New System.Windows.Forms.Padding(3)
        Me.UsrWarningLabel3.ScaleImage = False
        Me.UsrWarningLabel3.Size = New System.Drawing.Size(413, 32)
        Me.UsrWarningLabel3.TabIndex = 5
        Me.UsrWarningLabel3.Text = "This is the data that specifies which boxes appear on the image, where they appea" & _
            "r, and the initial base values for each location."
        '
        'UsrWarningLabel1
        '
        Me.UsrWarningLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsrWarningLabel1.Image = Global.GCA5.My.Resources.Resources.alpha_16_pin_blue
        Me.UsrWarningLabel1.Location = New System.Drawing.Point(3, 16)
        Me.UsrWarningLabel1.Name = "UsrWarningLabel1"
        Me.UsrWarningLabel1.Padding = New System.Windows.Forms.Padding(3)
        Me.UsrWarningLabel1.ScaleImage = False
        Me.UsrWarningLabel1.Size = New System.Drawing.Size(413, 22)
        Me.UsrWarningLabel1.TabIndex = 1
        Me.UsrWarningLabel1.Text = "Body Part Locations and Initial Data"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtBodyName)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 47)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(419, 93)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Name Your Custom Body Type"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BackColor = System.Drawing.SystemColors.Info
        Me.Label5.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label5.Location = New System.Drawing.Point(6, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(3)
        Me.Label5.Size = New System.Drawing.Size(407, 48)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'txtBodyName
        '
        Me.txtBodyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBodyName.Location = New System.Drawing.Point(6, 19)
        Me.txtBodyName.Name = "txtBodyName"
        Me.txtBodyName.Size = New System.Drawing.Size(407, 20)
        Me.txtBodyName.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtBodyName, "The name for this body type.")
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(419, 35)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Save your custom body location and image information to your custom book, so you " & _
            "can use it with other characters in the future."
        '
        'ErrorLister
        '
        Me.ErrorLister.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorLister.Location = New System.Drawing.Point(12, 347)
        Me.ErrorLister.Name = "ErrorLister"
        Me.ErrorLister.Size = New System.Drawing.Size(431, 31)
        Me.ErrorLister.TabIndex = 10
        Me.ErrorLister.Visible = False
        '
        'frmSaveBody
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(455, 381)
        Me.Controls.Add(Me.ErrorLister)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveBody"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save Body Type"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBodyName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDestFile As System.Windows.Forms.TextBox
    Friend WithEvents ErrorLister As GCA5.usrErrorLister
    Friend WithEvents UsrWarningLabel1 As GCA5.MiserWarningLabel
    Friend WithEvents UsrWarningLabel2 As GCA5.MiserWarningLabel
    Friend WithEvents UsrWarningLabel4 As GCA5.MiserWarningLabel
    Friend WithEvents UsrWarningLabel3 As GCA5.MiserWarningLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
