<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackageBlock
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PackageBlock))
        Me.chkInstallUpdate = New System.Windows.Forms.CheckBox()
        Me.chkInstallPackage = New System.Windows.Forms.CheckBox()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.lnkMoreInfo = New System.Windows.Forms.LinkLabel()
        Me.pnlDetails = New System.Windows.Forms.Panel()
        Me.lblError = New MiserWarningLabel()
        Me.lblUpdateNotes = New MiserBBCodeLabel()
        Me.lblDescription = New MiserBBCodeLabel()
        Me.lblInstalled = New MiserWarningLabel()
        Me.lblName = New MiserWarningLabel()
        Me.pnlDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkInstallUpdate
        '
        Me.chkInstallUpdate.AutoSize = True
        Me.chkInstallUpdate.BackColor = System.Drawing.Color.Chocolate
        Me.chkInstallUpdate.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkInstallUpdate.Location = New System.Drawing.Point(3, 175)
        Me.chkInstallUpdate.Name = "chkInstallUpdate"
        Me.chkInstallUpdate.Padding = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.chkInstallUpdate.Size = New System.Drawing.Size(232, 20)
        Me.chkInstallUpdate.TabIndex = 6
        Me.chkInstallUpdate.Text = "Install this Update"
        Me.chkInstallUpdate.UseVisualStyleBackColor = False
        '
        'chkInstallPackage
        '
        Me.chkInstallPackage.AutoSize = True
        Me.chkInstallPackage.BackColor = System.Drawing.Color.Cyan
        Me.chkInstallPackage.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkInstallPackage.Location = New System.Drawing.Point(3, 195)
        Me.chkInstallPackage.Name = "chkInstallPackage"
        Me.chkInstallPackage.Padding = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.chkInstallPackage.Size = New System.Drawing.Size(232, 20)
        Me.chkInstallPackage.TabIndex = 7
        Me.chkInstallPackage.Text = "Install this Package"
        Me.chkInstallPackage.UseVisualStyleBackColor = False
        '
        'btnDetails
        '
        Me.btnDetails.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDetails.Location = New System.Drawing.Point(0, 0)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(94, 23)
        Me.btnDetails.TabIndex = 5
        Me.btnDetails.Text = "Details"
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'lnkMoreInfo
        '
        Me.lnkMoreInfo.BackColor = System.Drawing.Color.Ivory
        Me.lnkMoreInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkMoreInfo.Location = New System.Drawing.Point(3, 91)
        Me.lnkMoreInfo.Margin = New System.Windows.Forms.Padding(3)
        Me.lnkMoreInfo.Name = "lnkMoreInfo"
        Me.lnkMoreInfo.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lnkMoreInfo.Size = New System.Drawing.Size(232, 20)
        Me.lnkMoreInfo.TabIndex = 4
        Me.lnkMoreInfo.TabStop = True
        Me.lnkMoreInfo.Text = "More Info"
        '
        'pnlDetails
        '
        Me.pnlDetails.BackColor = System.Drawing.Color.ForestGreen
        Me.pnlDetails.Controls.Add(Me.btnDetails)
        Me.pnlDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDetails.Enabled = False
        Me.pnlDetails.Location = New System.Drawing.Point(3, 111)
        Me.pnlDetails.Name = "pnlDetails"
        Me.pnlDetails.Size = New System.Drawing.Size(232, 23)
        Me.pnlDetails.TabIndex = 9
        Me.pnlDetails.Visible = False
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.MistyRose
        Me.lblError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblError.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblError.Image = My.Resources.Resources.alpha_24_error
        Me.lblError.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblError.Location = New System.Drawing.Point(3, 134)
        Me.lblError.Name = "lblError"
        Me.lblError.ScaleImage = False
        Me.lblError.Size = New System.Drawing.Size(232, 41)
        Me.lblError.TabIndex = 8
        Me.lblError.Text = "One or more of the files in this package were not available from the update site, " & _
    "or they were the wrong files."
        '
        'lblUpdateNotes
        '
        Me.lblUpdateNotes.AccessibleDescription = "Update Notes"
        Me.lblUpdateNotes.AccessibleName = "Update Notes"
        Me.lblUpdateNotes.BackColor = System.Drawing.Color.PeachPuff
        Me.lblUpdateNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUpdateNotes.DrawLineRules = False
        Me.lblUpdateNotes.DrawTextBounds = False
        Me.lblUpdateNotes.Location = New System.Drawing.Point(3, 71)
        Me.lblUpdateNotes.Name = "lblUpdateNotes"
        Me.lblUpdateNotes.Padding = New System.Windows.Forms.Padding(3)
        Me.lblUpdateNotes.Size = New System.Drawing.Size(232, 20)
        Me.lblUpdateNotes.TabIndex = 3
        Me.lblUpdateNotes.Text = "Update Notes"
        '
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = "Description"
        Me.lblDescription.AccessibleName = "Description"
        Me.lblDescription.BackColor = System.Drawing.Color.SeaShell
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.DrawLineRules = False
        Me.lblDescription.DrawTextBounds = False
        Me.lblDescription.Location = New System.Drawing.Point(3, 51)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Padding = New System.Windows.Forms.Padding(3)
        Me.lblDescription.Size = New System.Drawing.Size(232, 20)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        '
        'lblInstalled
        '
        Me.lblInstalled.BackColor = System.Drawing.Color.LightGray
        Me.lblInstalled.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstalled.Image = CType(resources.GetObject("lblInstalled.Image"), System.Drawing.Image)
        Me.lblInstalled.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblInstalled.Location = New System.Drawing.Point(3, 27)
        Me.lblInstalled.Name = "lblInstalled"
        Me.lblInstalled.ScaleImage = False
        Me.lblInstalled.Size = New System.Drawing.Size(232, 24)
        Me.lblInstalled.TabIndex = 1
        Me.lblInstalled.Text = "Installed or not."
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.DarkGray
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Image = CType(resources.GetObject("lblName.Image"), System.Drawing.Image)
        Me.lblName.ImageAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lblName.Location = New System.Drawing.Point(3, 3)
        Me.lblName.Name = "lblName"
        Me.lblName.ScaleImage = False
        Me.lblName.Size = New System.Drawing.Size(232, 24)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name of the Package Here"
        '
        'PackageBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PaleGreen
        Me.Controls.Add(Me.chkInstallPackage)
        Me.Controls.Add(Me.chkInstallUpdate)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.pnlDetails)
        Me.Controls.Add(Me.lnkMoreInfo)
        Me.Controls.Add(Me.lblUpdateNotes)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblInstalled)
        Me.Controls.Add(Me.lblName)
        Me.Name = "PackageBlock"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(238, 240)
        Me.pnlDetails.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As MiserWarningLabel
    Friend WithEvents lblInstalled As MiserWarningLabel
    Friend WithEvents chkInstallUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblDescription As MiserBBCodeLabel
    Friend WithEvents lblUpdateNotes As MiserBBCodeLabel
    Friend WithEvents chkInstallPackage As System.Windows.Forms.CheckBox
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents lnkMoreInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents lblError As MiserWarningLabel
    Friend WithEvents pnlDetails As System.Windows.Forms.Panel

End Class
