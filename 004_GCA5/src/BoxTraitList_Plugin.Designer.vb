<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxTraitList_Plugin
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
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.lblNothing = New System.Windows.Forms.Label()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.lblCharacterItems = New System.Windows.Forms.Label()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RebuildToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GrayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YellowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearOrderByToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DoubleWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DoubleClickToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShadeAlternateLinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewAttrbiuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlSurface.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.PaleTurquoise
        Me.pnlSurface.Controls.Add(Me.lblNothing)
        Me.pnlSurface.Controls.Add(Me.lstBox)
        Me.pnlSurface.Controls.Add(Me.pnlTop)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSurface.Size = New System.Drawing.Size(284, 380)
        Me.pnlSurface.TabIndex = 2
        '
        'lblNothing
        '
        Me.lblNothing.AllowDrop = True
        Me.lblNothing.Location = New System.Drawing.Point(13, 47)
        Me.lblNothing.Name = "lblNothing"
        Me.lblNothing.Size = New System.Drawing.Size(100, 23)
        Me.lblNothing.TabIndex = 11
        Me.lblNothing.Text = "Label1"
        '
        'lstBox
        '
        Me.lstBox.AllowDrop = True
        Me.lstBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstBox.FormattingEnabled = True
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(5, 39)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBox.Size = New System.Drawing.Size(274, 336)
        Me.lstBox.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnOptions)
        Me.pnlTop.Controls.Add(Me.lblCharacterItems)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(5, 5)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(274, 34)
        Me.pnlTop.TabIndex = 10
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Image = My.Resources.Resources.list_16a_gear
        Me.btnOptions.Location = New System.Drawing.Point(255, 3)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(16, 16)
        Me.btnOptions.TabIndex = 10
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'lblCharacterItems
        '
        Me.lblCharacterItems.AllowDrop = True
        Me.lblCharacterItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCharacterItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCharacterItems.ImageIndex = 0
        Me.lblCharacterItems.Location = New System.Drawing.Point(0, 0)
        Me.lblCharacterItems.Margin = New System.Windows.Forms.Padding(3)
        Me.lblCharacterItems.Name = "lblCharacterItems"
        Me.lblCharacterItems.Size = New System.Drawing.Size(274, 34)
        Me.lblCharacterItems.TabIndex = 9
        Me.lblCharacterItems.Text = "Character Items"
        Me.lblCharacterItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RebuildToolStripMenuItem, Me.ToolStripMenuItem1, Me.ClearOrderByToolStripMenuItem, Me.ToolStripMenuItem4, Me.DoubleWidthToolStripMenuItem, Me.DoubleClickToolStripMenuItem, Me.ShadeAlternateLinesToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItem2, Me.NewAttrbiuteToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(243, 192)
        '
        'RebuildToolStripMenuItem
        '
        Me.RebuildToolStripMenuItem.Name = "RebuildToolStripMenuItem"
        Me.RebuildToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.RebuildToolStripMenuItem.Text = "&Refresh Box"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GrayToolStripMenuItem, Me.RedToolStripMenuItem, Me.YellowToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(242, 22)
        Me.ToolStripMenuItem1.Text = "Column Sort Order Marker"
        '
        'GrayToolStripMenuItem
        '
        Me.GrayToolStripMenuItem.Image = My.Resources.Resources.alpha_16_indicate_sort_down_gray
        Me.GrayToolStripMenuItem.Name = "GrayToolStripMenuItem"
        Me.GrayToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.GrayToolStripMenuItem.Text = "Gray"
        '
        'RedToolStripMenuItem
        '
        Me.RedToolStripMenuItem.Image = My.Resources.Resources.alpha_16_indicate_sort_down_red
        Me.RedToolStripMenuItem.Name = "RedToolStripMenuItem"
        Me.RedToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.RedToolStripMenuItem.Text = "Red"
        '
        'YellowToolStripMenuItem
        '
        Me.YellowToolStripMenuItem.Image = My.Resources.Resources.alpha_16_indicate_sort_down_yellow
        Me.YellowToolStripMenuItem.Name = "YellowToolStripMenuItem"
        Me.YellowToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.YellowToolStripMenuItem.Text = "Yellow"
        '
        'ClearOrderByToolStripMenuItem
        '
        Me.ClearOrderByToolStripMenuItem.Name = "ClearOrderByToolStripMenuItem"
        Me.ClearOrderByToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ClearOrderByToolStripMenuItem.Text = "&Clear OrderBy"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(239, 6)
        '
        'DoubleWidthToolStripMenuItem
        '
        Me.DoubleWidthToolStripMenuItem.Image = My.Resources.Resources.alpha_24_tick
        Me.DoubleWidthToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DoubleWidthToolStripMenuItem.Name = "DoubleWidthToolStripMenuItem"
        Me.DoubleWidthToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.DoubleWidthToolStripMenuItem.Text = "Double &Width"
        '
        'DoubleClickToolStripMenuItem
        '
        Me.DoubleClickToolStripMenuItem.Name = "DoubleClickToolStripMenuItem"
        Me.DoubleClickToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.DoubleClickToolStripMenuItem.Text = "Double-Click Opens Trait Dialog"
        '
        'ShadeAlternateLinesToolStripMenuItem
        '
        Me.ShadeAlternateLinesToolStripMenuItem.Name = "ShadeAlternateLinesToolStripMenuItem"
        Me.ShadeAlternateLinesToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ShadeAlternateLinesToolStripMenuItem.Text = "Shade Alternate Lines"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(239, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(242, 22)
        Me.ToolStripMenuItem2.Text = "Traits &Dialog"
        '
        'NewAttrbiuteToolStripMenuItem
        '
        Me.NewAttrbiuteToolStripMenuItem.Name = "NewAttrbiuteToolStripMenuItem"
        Me.NewAttrbiuteToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.NewAttrbiuteToolStripMenuItem.Text = "Create &New Attrbiute"
        '
        'BoxTraitList_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "BoxTraitList_Plugin"
        Me.Size = New System.Drawing.Size(284, 380)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents lblNothing As System.Windows.Forms.Label
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents lblCharacterItems As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RebuildToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GrayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YellowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearOrderByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DoubleWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewAttrbiuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShadeAlternateLinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DoubleClickToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
