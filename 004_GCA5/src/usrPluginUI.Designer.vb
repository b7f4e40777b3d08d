<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrPluginUI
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
        Me.DisplayBlock = New GCA5.MiserOptionsBlock
        Me.pnlIcons = New System.Windows.Forms.FlowLayoutPanel
        Me.lblIsControl = New GCA5.MiserBBCodeImageLabel
        Me.lblIsBasicPlugin = New GCA5.MiserBBCodeImageLabel
        Me.lblIsExportSheet = New GCA5.MiserBBCodeImageLabel
        Me.lblIsPrintSheet = New GCA5.MiserBBCodeImageLabel
        Me.lblIsBuiltIn = New GCA5.MiserBBCodeImageLabel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnEnableDisable = New System.Windows.Forms.Button
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblPath = New System.Windows.Forms.Label
        Me.DisplayBlock.SuspendLayout()
        Me.pnlIcons.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayBlock
        '
        Me.DisplayBlock.BackColor = System.Drawing.SystemColors.Window
        Me.DisplayBlock.BoxColor = System.Drawing.Color.Green
        Me.DisplayBlock.ContentBackColor = System.Drawing.Color.White
        Me.DisplayBlock.Controls.Add(Me.pnlIcons)
        Me.DisplayBlock.Controls.Add(Me.Panel1)
        Me.DisplayBlock.Controls.Add(Me.lblVersion)
        Me.DisplayBlock.Controls.Add(Me.lblPath)
        Me.DisplayBlock.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DisplayBlock.Image = Nothing
        Me.DisplayBlock.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.DisplayBlock.Location = New System.Drawing.Point(0, 0)
        Me.DisplayBlock.Name = "DisplayBlock"
        Me.DisplayBlock.Prompt = "Description of the plugin goes here"
        Me.DisplayBlock.PromptBackColor = System.Drawing.Color.Honeydew
        Me.DisplayBlock.PromptForeColor = System.Drawing.Color.Black
        Me.DisplayBlock.ScaleImage = False
        Me.DisplayBlock.ShowImage = False
        Me.DisplayBlock.Size = New System.Drawing.Size(297, 267)
        Me.DisplayBlock.SubduedTitle = False
        Me.DisplayBlock.TabIndex = 2
        Me.DisplayBlock.Title = "Plugin Name Goes Here"
        Me.DisplayBlock.TitleBackColor = System.Drawing.Color.Green
        Me.DisplayBlock.TitleForeColor = System.Drawing.Color.White
        '
        'pnlIcons
        '
        Me.pnlIcons.Controls.Add(Me.lblIsControl)
        Me.pnlIcons.Controls.Add(Me.lblIsBasicPlugin)
        Me.pnlIcons.Controls.Add(Me.lblIsExportSheet)
        Me.pnlIcons.Controls.Add(Me.lblIsPrintSheet)
        Me.pnlIcons.Controls.Add(Me.lblIsBuiltIn)
        Me.pnlIcons.Location = New System.Drawing.Point(9, 49)
        Me.pnlIcons.Name = "pnlIcons"
        Me.pnlIcons.Size = New System.Drawing.Size(279, 140)
        Me.pnlIcons.TabIndex = 3
        '
        'lblIsControl
        '
        Me.lblIsControl.Image = My.Resources.Resources.alpha_24_flow_left_to_right_breaks
        Me.lblIsControl.ImageRight = Nothing
        Me.lblIsControl.Location = New System.Drawing.Point(3, 3)
        Me.lblIsControl.Name = "lblIsControl"
        Me.lblIsControl.ScaleImage = False
        Me.lblIsControl.Size = New System.Drawing.Size(117, 24)
        Me.lblIsControl.TabIndex = 14
        Me.lblIsControl.Text = "Box (Unified view)"
        '
        'lblIsBasicPlugin
        '
        Me.lblIsBasicPlugin.Image = My.Resources.Resources.alpha_24_plugin
        Me.lblIsBasicPlugin.ImageRight = Nothing
        Me.lblIsBasicPlugin.Location = New System.Drawing.Point(126, 3)
        Me.lblIsBasicPlugin.Name = "lblIsBasicPlugin"
        Me.lblIsBasicPlugin.ScaleImage = False
        Me.lblIsBasicPlugin.Size = New System.Drawing.Size(89, 24)
        Me.lblIsBasicPlugin.TabIndex = 15
        Me.lblIsBasicPlugin.Text = "Basic Plugin"
        '
        'lblIsExportSheet
        '
        Me.lblIsExportSheet.Image = My.Resources.Resources.alpha_24_export
        Me.lblIsExportSheet.ImageRight = Nothing
        Me.lblIsExportSheet.Location = New System.Drawing.Point(3, 33)
        Me.lblIsExportSheet.Name = "lblIsExportSheet"
        Me.lblIsExportSheet.ScaleImage = False
        Me.lblIsExportSheet.Size = New System.Drawing.Size(91, 24)
        Me.lblIsExportSheet.TabIndex = 16
        Me.lblIsExportSheet.Text = "Export Sheet"
        '
        'lblIsPrintSheet
        '
        Me.lblIsPrintSheet.Image = My.Resources.Resources.alpha_24_print
        Me.lblIsPrintSheet.ImageRight = Nothing
        Me.lblIsPrintSheet.Location = New System.Drawing.Point(100, 33)
        Me.lblIsPrintSheet.Name = "lblIsPrintSheet"
        Me.lblIsPrintSheet.ScaleImage = False
        Me.lblIsPrintSheet.Size = New System.Drawing.Size(82, 24)
        Me.lblIsPrintSheet.TabIndex = 17
        Me.lblIsPrintSheet.Text = "Print Sheet"
        '
        'lblIsBuiltIn
        '
        Me.lblIsBuiltIn.Image = My.Resources.Resources.alpha_24_pin_red
        Me.lblIsBuiltIn.ImageRight = Nothing
        Me.lblIsBuiltIn.Location = New System.Drawing.Point(188, 33)
        Me.lblIsBuiltIn.Name = "lblIsBuiltIn"
        Me.lblIsBuiltIn.ScaleImage = False
        Me.lblIsBuiltIn.Size = New System.Drawing.Size(62, 24)
        Me.lblIsBuiltIn.TabIndex = 13
        Me.lblIsBuiltIn.Text = "Built-in"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnEnableDisable)
        Me.Panel1.Location = New System.Drawing.Point(9, 195)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(279, 25)
        Me.Panel1.TabIndex = 8
        '
        'btnEnableDisable
        '
        Me.btnEnableDisable.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnEnableDisable.Image = My.Resources.Resources.alpha_16_cross
        Me.btnEnableDisable.Location = New System.Drawing.Point(0, 0)
        Me.btnEnableDisable.Name = "btnEnableDisable"
        Me.btnEnableDisable.Size = New System.Drawing.Size(137, 25)
        Me.btnEnableDisable.TabIndex = 0
        Me.btnEnableDisable.Text = "Disable this plugin"
        Me.btnEnableDisable.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnEnableDisable.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(9, 226)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(3)
        Me.lblVersion.MaximumSize = New System.Drawing.Size(279, 0)
        Me.lblVersion.MinimumSize = New System.Drawing.Size(279, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(279, 13)
        Me.lblVersion.TabIndex = 9
        Me.lblVersion.Text = "version"
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath.Location = New System.Drawing.Point(9, 245)
        Me.lblPath.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPath.MaximumSize = New System.Drawing.Size(279, 0)
        Me.lblPath.MinimumSize = New System.Drawing.Size(279, 0)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(279, 13)
        Me.lblPath.TabIndex = 7
        Me.lblPath.Text = "\user\docs\whatever"
        '
        'usrPluginUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DisplayBlock)
        Me.Name = "usrPluginUI"
        Me.Size = New System.Drawing.Size(577, 446)
        Me.DisplayBlock.ResumeLayout(False)
        Me.DisplayBlock.PerformLayout()
        Me.pnlIcons.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DisplayBlock As GCA5.MiserOptionsBlock
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnEnableDisable As System.Windows.Forms.Button
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents pnlIcons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblIsBuiltIn As GCA5.MiserBBCodeImageLabel
    Friend WithEvents lblIsControl As GCA5.MiserBBCodeImageLabel
    Friend WithEvents lblIsBasicPlugin As GCA5.MiserBBCodeImageLabel
    Friend WithEvents lblIsExportSheet As GCA5.MiserBBCodeImageLabel
    Friend WithEvents lblIsPrintSheet As GCA5.MiserBBCodeImageLabel

End Class
