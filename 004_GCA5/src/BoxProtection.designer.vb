<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxProtection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BoxProtection))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmbLoadouts = New System.Windows.Forms.ComboBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DoubleWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DoNotShowLocationsOfDR0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstLayers = New System.Windows.Forms.ListBox()
        Me.lstArmor = New System.Windows.Forms.ListBox()
        Me.lstShields = New System.Windows.Forms.ListBox()
        Me.ExpandLocationsToFitValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Image = My.Resources.Resources.list_16a_gear
        Me.btnOptions.Location = New System.Drawing.Point(295, 0)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(23, 23)
        Me.btnOptions.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnOptions, "Options")
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.ImageIndex = 0
        Me.btnBrowse.ImageList = Me.ImageList1
        Me.btnBrowse.Location = New System.Drawing.Point(252, 0)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(30, 23)
        Me.btnBrowse.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnBrowse, "Protection Window...")
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "toolbit_16_shield.bmp")
        '
        'cmbLoadouts
        '
        Me.cmbLoadouts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoadouts.FormattingEnabled = True
        Me.cmbLoadouts.Location = New System.Drawing.Point(3, 3)
        Me.cmbLoadouts.Name = "cmbLoadouts"
        Me.cmbLoadouts.Size = New System.Drawing.Size(121, 21)
        Me.cmbLoadouts.TabIndex = 3
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DoubleWidthToolStripMenuItem, Me.ExpandLocationsToFitValuesToolStripMenuItem, Me.DoNotShowLocationsOfDR0ToolStripMenuItem, Me.ToolStripSeparator1, Me.CopyToClipboardToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(240, 98)
        '
        'DoubleWidthToolStripMenuItem
        '
        Me.DoubleWidthToolStripMenuItem.Image = My.Resources.Resources.alpha_24_tick
        Me.DoubleWidthToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DoubleWidthToolStripMenuItem.Name = "DoubleWidthToolStripMenuItem"
        Me.DoubleWidthToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.DoubleWidthToolStripMenuItem.Text = "Double Width"
        '
        'DoNotShowLocationsOfDR0ToolStripMenuItem
        '
        Me.DoNotShowLocationsOfDR0ToolStripMenuItem.Image = My.Resources.Resources.alpha_24_tick
        Me.DoNotShowLocationsOfDR0ToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DoNotShowLocationsOfDR0ToolStripMenuItem.Name = "DoNotShowLocationsOfDR0ToolStripMenuItem"
        Me.DoNotShowLocationsOfDR0ToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.DoNotShowLocationsOfDR0ToolStripMenuItem.Text = "Do Not Show Locations of DR 0"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(236, 6)
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to Clipboard"
        '
        'lstLayers
        '
        Me.lstLayers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstLayers.Enabled = False
        Me.lstLayers.IntegralHeight = False
        Me.lstLayers.Location = New System.Drawing.Point(3, 114)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.Size = New System.Drawing.Size(186, 84)
        Me.lstLayers.TabIndex = 14
        Me.lstLayers.Visible = False
        '
        'lstArmor
        '
        Me.lstArmor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstArmor.Enabled = False
        Me.lstArmor.IntegralHeight = False
        Me.lstArmor.ItemHeight = 16
        Me.lstArmor.Location = New System.Drawing.Point(3, 30)
        Me.lstArmor.Name = "lstArmor"
        Me.lstArmor.Size = New System.Drawing.Size(186, 78)
        Me.lstArmor.TabIndex = 5
        Me.lstArmor.Visible = False
        '
        'lstShields
        '
        Me.lstShields.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstShields.Enabled = False
        Me.lstShields.IntegralHeight = False
        Me.lstShields.Location = New System.Drawing.Point(3, 204)
        Me.lstShields.Name = "lstShields"
        Me.lstShields.Size = New System.Drawing.Size(186, 34)
        Me.lstShields.TabIndex = 15
        Me.lstShields.Visible = False
        '
        'ExpandLocationsToFitValuesToolStripMenuItem
        '
        Me.ExpandLocationsToFitValuesToolStripMenuItem.Name = "ExpandLocationsToFitValuesToolStripMenuItem"
        Me.ExpandLocationsToFitValuesToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.ExpandLocationsToFitValuesToolStripMenuItem.Text = "Expand Locations to Fit Values"
        '
        'BoxProtection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstShields)
        Me.Controls.Add(Me.lstLayers)
        Me.Controls.Add(Me.lstArmor)
        Me.Controls.Add(Me.btnOptions)
        Me.Controls.Add(Me.cmbLoadouts)
        Me.Controls.Add(Me.btnBrowse)
        Me.Name = "BoxProtection"
        Me.Size = New System.Drawing.Size(318, 256)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents cmbLoadouts As System.Windows.Forms.ComboBox
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DoubleWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DoNotShowLocationsOfDR0ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstLayers As System.Windows.Forms.ListBox
    Friend WithEvents lstArmor As System.Windows.Forms.ListBox
    Friend WithEvents lstShields As System.Windows.Forms.ListBox
    Friend WithEvents ExpandLocationsToFitValuesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
