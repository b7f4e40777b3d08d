<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrScoreDisplayBuilder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrScoreDisplayBuilder))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblDisplayScore = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.grpBuild = New System.Windows.Forms.GroupBox
        Me.chkDoNotIncludeScore = New System.Windows.Forms.CheckBox
        Me.C1SuperLabel1 = New C1.Win.C1SuperTooltip.C1SuperLabel
        Me.txtScore = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtFront = New System.Windows.Forms.TextBox
        Me.txtBack = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.radioBuildScore = New System.Windows.Forms.RadioButton
        Me.radioUseScore = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        Me.grpBuild.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.lblDisplayScore)
        Me.Panel1.Controls.Add(Me.lblName)
        Me.Panel1.Controls.Add(Me.grpBuild)
        Me.Panel1.Controls.Add(Me.radioBuildScore)
        Me.Panel1.Controls.Add(Me.radioUseScore)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(469, 289)
        Me.Panel1.TabIndex = 1
        '
        'lblDisplayScore
        '
        Me.lblDisplayScore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayScore.Location = New System.Drawing.Point(115, 6)
        Me.lblDisplayScore.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDisplayScore.Name = "lblDisplayScore"
        Me.lblDisplayScore.Size = New System.Drawing.Size(212, 17)
        Me.lblDisplayScore.TabIndex = 11
        Me.lblDisplayScore.Text = "5+3^"
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(9, 6)
        Me.lblName.Margin = New System.Windows.Forms.Padding(3)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(100, 17)
        Me.lblName.TabIndex = 10
        Me.lblName.Text = "Tech Level"
        '
        'grpBuild
        '
        Me.grpBuild.Controls.Add(Me.chkDoNotIncludeScore)
        Me.grpBuild.Controls.Add(Me.C1SuperLabel1)
        Me.grpBuild.Controls.Add(Me.txtScore)
        Me.grpBuild.Controls.Add(Me.Label4)
        Me.grpBuild.Controls.Add(Me.txtFront)
        Me.grpBuild.Controls.Add(Me.txtBack)
        Me.grpBuild.Controls.Add(Me.Label2)
        Me.grpBuild.Controls.Add(Me.Label1)
        Me.grpBuild.Location = New System.Drawing.Point(6, 75)
        Me.grpBuild.Name = "grpBuild"
        Me.grpBuild.Size = New System.Drawing.Size(445, 199)
        Me.grpBuild.TabIndex = 9
        Me.grpBuild.TabStop = False
        '
        'chkDoNotIncludeScore
        '
        Me.chkDoNotIncludeScore.AutoSize = True
        Me.chkDoNotIncludeScore.Location = New System.Drawing.Point(175, 44)
        Me.chkDoNotIncludeScore.Name = "chkDoNotIncludeScore"
        Me.chkDoNotIncludeScore.Size = New System.Drawing.Size(142, 17)
        Me.chkDoNotIncludeScore.TabIndex = 29
        Me.chkDoNotIncludeScore.Text = "Do not include the score"
        Me.chkDoNotIncludeScore.UseVisualStyleBackColor = True
        '
        'C1SuperLabel1
        '
        Me.C1SuperLabel1.BackColor = System.Drawing.SystemColors.Info
        Me.C1SuperLabel1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.C1SuperLabel1.Location = New System.Drawing.Point(6, 94)
        Me.C1SuperLabel1.Name = "C1SuperLabel1"
        Me.C1SuperLabel1.Size = New System.Drawing.Size(433, 99)
        Me.C1SuperLabel1.TabIndex = 8
        Me.C1SuperLabel1.Text = resources.GetString("C1SuperLabel1.Text")
        Me.C1SuperLabel1.UseMnemonic = True
        '
        'txtScore
        '
        Me.txtScore.Location = New System.Drawing.Point(112, 42)
        Me.txtScore.Name = "txtScore"
        Me.txtScore.ReadOnly = True
        Me.txtScore.Size = New System.Drawing.Size(57, 20)
        Me.txtScore.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 45)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 17)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Score"
        '
        'txtFront
        '
        Me.txtFront.Location = New System.Drawing.Point(112, 16)
        Me.txtFront.Name = "txtFront"
        Me.txtFront.Size = New System.Drawing.Size(327, 20)
        Me.txtFront.TabIndex = 3
        '
        'txtBack
        '
        Me.txtBack.Location = New System.Drawing.Point(112, 68)
        Me.txtBack.Name = "txtBack"
        Me.txtBack.Size = New System.Drawing.Size(327, 20)
        Me.txtBack.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 71)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Back Portion"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 19)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Front Portion"
        '
        'radioBuildScore
        '
        Me.radioBuildScore.AutoSize = True
        Me.radioBuildScore.Location = New System.Drawing.Point(12, 52)
        Me.radioBuildScore.Name = "radioBuildScore"
        Me.radioBuildScore.Size = New System.Drawing.Size(403, 17)
        Me.radioBuildScore.TabIndex = 5
        Me.radioBuildScore.TabStop = True
        Me.radioBuildScore.Text = "Build the displayed score from parts. Score and displayed value may be different" & _
            "."
        Me.radioBuildScore.UseVisualStyleBackColor = True
        '
        'radioUseScore
        '
        Me.radioUseScore.AutoSize = True
        Me.radioUseScore.Location = New System.Drawing.Point(12, 29)
        Me.radioUseScore.Name = "radioUseScore"
        Me.radioUseScore.Size = New System.Drawing.Size(327, 17)
        Me.radioUseScore.TabIndex = 4
        Me.radioUseScore.TabStop = True
        Me.radioUseScore.Text = "Use the score as is. Score and displayed value will be the same."
        Me.radioUseScore.UseVisualStyleBackColor = True
        '
        'usrScoreDisplayBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "usrScoreDisplayBuilder"
        Me.Size = New System.Drawing.Size(469, 289)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpBuild.ResumeLayout(False)
        Me.grpBuild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblDisplayScore As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents grpBuild As System.Windows.Forms.GroupBox
    Friend WithEvents chkDoNotIncludeScore As System.Windows.Forms.CheckBox
    Friend WithEvents C1SuperLabel1 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents txtScore As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFront As System.Windows.Forms.TextBox
    Friend WithEvents txtBack As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents radioBuildScore As System.Windows.Forms.RadioButton
    Friend WithEvents radioUseScore As System.Windows.Forms.RadioButton

End Class
