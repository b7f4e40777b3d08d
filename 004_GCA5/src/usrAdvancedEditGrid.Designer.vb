Imports C1.Win.C1FlexGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrAdvancedEditGrid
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrAdvancedEditGrid))
    Me.flexgrid = New C1.Win.C1FlexGrid.C1FlexGrid()
    Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.mnuAddTag = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRemoveTag = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuCopyTags = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuPasteTags = New System.Windows.Forms.ToolStripMenuItem()
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.rtfViewInfo = New System.Windows.Forms.RichTextBox()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.btnSave = New System.Windows.Forms.Button()
    Me.btnAddTag = New System.Windows.Forms.Button()
    Me.btnRemoveTag = New System.Windows.Forms.Button()
    Me.pnlIDKey = New System.Windows.Forms.Panel()
    Me.txtIDKey = New System.Windows.Forms.TextBox()
    Me.Label4 = New System.Windows.Forms.Label()
    CType(Me.flexgrid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ContextMenuStrip1.SuspendLayout()
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SplitContainer1.Panel1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.pnlIDKey.SuspendLayout()
    Me.SuspendLayout()
    '
    'flexgrid
    '
    Me.flexgrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
    Me.flexgrid.AutoClipboard = True
    Me.flexgrid.AutoResize = True
    Me.flexgrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
    Me.flexgrid.ColumnInfo = resources.GetString("flexgrid.ColumnInfo")
    Me.flexgrid.ContextMenuStrip = Me.ContextMenuStrip1
    Me.flexgrid.Dock = System.Windows.Forms.DockStyle.Fill
    Me.flexgrid.ExtendLastCol = True
    Me.flexgrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.flexgrid.Location = New System.Drawing.Point(0, 19)
    Me.flexgrid.Name = "flexgrid"
    Me.flexgrid.Rows.Count = 1
    Me.flexgrid.Rows.DefaultSize = 19
    Me.flexgrid.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
    Me.flexgrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
    Me.flexgrid.Size = New System.Drawing.Size(354, 171)
    Me.flexgrid.StyleInfo = resources.GetString("flexgrid.StyleInfo")
    Me.flexgrid.TabIndex = 1
    Me.flexgrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Silver
    '
    'ContextMenuStrip1
    '
    Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
    Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddTag, Me.mnuRemoveTag, Me.ToolStripSeparator1, Me.mnuCopyTags, Me.mnuPasteTags})
    Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
    Me.ContextMenuStrip1.Size = New System.Drawing.Size(211, 130)
    '
    'mnuAddTag
    '
    Me.mnuAddTag.Image = My.Resources.Resources.toolbit_24_new
    Me.mnuAddTag.ImageTransparentColor = System.Drawing.Color.Fuchsia
    Me.mnuAddTag.Name = "mnuAddTag"
    Me.mnuAddTag.Size = New System.Drawing.Size(210, 30)
    Me.mnuAddTag.Text = "&Add Tag"
    '
    'mnuRemoveTag
    '
    Me.mnuRemoveTag.Image = My.Resources.Resources.toolbit_24_delete
    Me.mnuRemoveTag.ImageTransparentColor = System.Drawing.Color.Fuchsia
    Me.mnuRemoveTag.Name = "mnuRemoveTag"
    Me.mnuRemoveTag.Size = New System.Drawing.Size(210, 30)
    Me.mnuRemoveTag.Text = "&Remove Tag"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(207, 6)
    '
    'mnuCopyTags
    '
    Me.mnuCopyTags.Name = "mnuCopyTags"
    Me.mnuCopyTags.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
    Me.mnuCopyTags.Size = New System.Drawing.Size(210, 30)
    Me.mnuCopyTags.Text = "Copy Tags"
    '
    'mnuPasteTags
    '
    Me.mnuPasteTags.Name = "mnuPasteTags"
    Me.mnuPasteTags.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
    Me.mnuPasteTags.Size = New System.Drawing.Size(210, 30)
    Me.mnuPasteTags.Text = "Paste Tags"
    '
    'SplitContainer1
    '
    Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
    Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer1.Name = "SplitContainer1"
    Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.Controls.Add(Me.flexgrid)
    Me.SplitContainer1.Panel1.Controls.Add(Me.pnlIDKey)
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.rtfViewInfo)
    Me.SplitContainer1.Panel2MinSize = 0
    Me.SplitContainer1.Size = New System.Drawing.Size(354, 275)
    Me.SplitContainer1.SplitterDistance = 190
    Me.SplitContainer1.TabIndex = 2
    '
    'rtfViewInfo
    '
    Me.rtfViewInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.rtfViewInfo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.rtfViewInfo.Location = New System.Drawing.Point(0, 0)
    Me.rtfViewInfo.Name = "rtfViewInfo"
    Me.rtfViewInfo.ReadOnly = True
    Me.rtfViewInfo.Size = New System.Drawing.Size(354, 81)
    Me.rtfViewInfo.TabIndex = 0
    Me.rtfViewInfo.Text = ""
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.SystemColors.Window
    Me.Panel1.Controls.Add(Me.btnSave)
    Me.Panel1.Controls.Add(Me.btnAddTag)
    Me.Panel1.Controls.Add(Me.btnRemoveTag)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Panel1.Location = New System.Drawing.Point(0, 275)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(354, 34)
    Me.Panel1.TabIndex = 45
    '
    'btnSave
    '
    Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSave.Image = My.Resources.Resources.alpha_16_save
    Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnSave.Location = New System.Drawing.Point(254, 6)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(97, 23)
    Me.btnSave.TabIndex = 69
    Me.btnSave.Text = "Save to File..."
    Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnSave.UseVisualStyleBackColor = True
    '
    'btnAddTag
    '
    Me.btnAddTag.Image = My.Resources.Resources.alpha_16_tag_add
    Me.btnAddTag.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnAddTag.Location = New System.Drawing.Point(6, 6)
    Me.btnAddTag.Name = "btnAddTag"
    Me.btnAddTag.Size = New System.Drawing.Size(97, 23)
    Me.btnAddTag.TabIndex = 0
    Me.btnAddTag.Text = "&Add Tag"
    Me.btnAddTag.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnAddTag.UseVisualStyleBackColor = True
    '
    'btnRemoveTag
    '
    Me.btnRemoveTag.Enabled = False
    Me.btnRemoveTag.Image = My.Resources.Resources.alpha_16_tag_delete
    Me.btnRemoveTag.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnRemoveTag.Location = New System.Drawing.Point(109, 6)
    Me.btnRemoveTag.Name = "btnRemoveTag"
    Me.btnRemoveTag.Size = New System.Drawing.Size(97, 23)
    Me.btnRemoveTag.TabIndex = 1
    Me.btnRemoveTag.Text = "&Remove Tag"
    Me.btnRemoveTag.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnRemoveTag.UseVisualStyleBackColor = True
    '
    'pnlIDKey
    '
    Me.pnlIDKey.AutoSize = True
    Me.pnlIDKey.BackColor = System.Drawing.SystemColors.Control
    Me.pnlIDKey.Controls.Add(Me.txtIDKey)
    Me.pnlIDKey.Controls.Add(Me.Label4)
    Me.pnlIDKey.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlIDKey.ForeColor = System.Drawing.SystemColors.WindowText
    Me.pnlIDKey.Location = New System.Drawing.Point(0, 0)
    Me.pnlIDKey.Name = "pnlIDKey"
    Me.pnlIDKey.Size = New System.Drawing.Size(354, 19)
    Me.pnlIDKey.TabIndex = 4
    '
    'txtIDKey
    '
    Me.txtIDKey.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.txtIDKey.Location = New System.Drawing.Point(48, 3)
    Me.txtIDKey.Name = "txtIDKey"
    Me.txtIDKey.ReadOnly = True
    Me.txtIDKey.Size = New System.Drawing.Size(96, 13)
    Me.txtIDKey.TabIndex = 71
    Me.txtIDKey.Text = "1234567890"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(6, 3)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(36, 13)
    Me.Label4.TabIndex = 72
    Me.Label4.Text = "IDKey"
    '
    'usrAdvancedEditGrid
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.SplitContainer1)
    Me.Controls.Add(Me.Panel1)
    Me.Name = "usrAdvancedEditGrid"
    Me.Size = New System.Drawing.Size(354, 309)
    CType(Me.flexgrid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ContextMenuStrip1.ResumeLayout(False)
    Me.SplitContainer1.Panel1.ResumeLayout(False)
    Me.SplitContainer1.Panel1.PerformLayout()
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SplitContainer1.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.pnlIDKey.ResumeLayout(False)
    Me.pnlIDKey.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents flexgrid As C1FlexGrid
  Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents mnuAddTag As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuRemoveTag As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
  Friend WithEvents rtfViewInfo As System.Windows.Forms.RichTextBox
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents mnuCopyTags As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuPasteTags As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents btnAddTag As System.Windows.Forms.Button
  Friend WithEvents btnRemoveTag As System.Windows.Forms.Button
  Friend WithEvents btnSave As System.Windows.Forms.Button
  Friend WithEvents pnlIDKey As System.Windows.Forms.Panel
  Friend WithEvents txtIDKey As System.Windows.Forms.TextBox
  Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
