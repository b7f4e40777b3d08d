<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiserSimpleRTFEditor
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MiserSimpleRTFEditor))
    Me.rtfBox = New System.Windows.Forms.RichTextBox
    Me.ToolBar = New System.Windows.Forms.ToolStrip
    Me.toolBoldButton = New System.Windows.Forms.ToolStripButton
    Me.toolItalicButton = New System.Windows.Forms.ToolStripButton
    Me.toolColorSplit = New System.Windows.Forms.ToolStripSplitButton
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
    Me.toolFontButton = New System.Windows.Forms.ToolStripButton
    Me.toolFontLabel = New System.Windows.Forms.ToolStripLabel
    Me.ToolBar.SuspendLayout()
    Me.SuspendLayout()
    '
    'rtfBox
    '
    Me.rtfBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.rtfBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.rtfBox.Location = New System.Drawing.Point(0, 25)
    Me.rtfBox.Name = "rtfBox"
    Me.rtfBox.Size = New System.Drawing.Size(514, 128)
    Me.rtfBox.TabIndex = 25
    Me.rtfBox.Text = ""
    '
    'ToolBar
    '
    Me.ToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolBoldButton, Me.toolItalicButton, Me.toolColorSplit, Me.ToolStripSeparator1, Me.toolFontButton, Me.toolFontLabel})
    Me.ToolBar.Location = New System.Drawing.Point(0, 0)
    Me.ToolBar.Name = "ToolBar"
    Me.ToolBar.Size = New System.Drawing.Size(514, 25)
    Me.ToolBar.TabIndex = 29
    Me.ToolBar.Text = "ToolStrip1"
    '
    'toolBoldButton
    '
    Me.toolBoldButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.toolBoldButton.Image = CType(resources.GetObject("toolBoldButton.Image"), System.Drawing.Image)
    Me.toolBoldButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolBoldButton.Name = "toolBoldButton"
    Me.toolBoldButton.Size = New System.Drawing.Size(23, 22)
    Me.toolBoldButton.Text = "Bold"
    '
    'toolItalicButton
    '
    Me.toolItalicButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.toolItalicButton.Image = CType(resources.GetObject("toolItalicButton.Image"), System.Drawing.Image)
    Me.toolItalicButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolItalicButton.Name = "toolItalicButton"
    Me.toolItalicButton.Size = New System.Drawing.Size(23, 22)
    Me.toolItalicButton.Text = "Italic"
    '
    'toolColorSplit
    '
    Me.toolColorSplit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.toolColorSplit.Image = CType(resources.GetObject("toolColorSplit.Image"), System.Drawing.Image)
    Me.toolColorSplit.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolColorSplit.Name = "toolColorSplit"
    Me.toolColorSplit.Size = New System.Drawing.Size(32, 22)
    Me.toolColorSplit.Text = "Text Color"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
    '
    'toolFontButton
    '
    Me.toolFontButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.toolFontButton.Image = CType(resources.GetObject("toolFontButton.Image"), System.Drawing.Image)
    Me.toolFontButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolFontButton.Name = "toolFontButton"
    Me.toolFontButton.Size = New System.Drawing.Size(23, 22)
    Me.toolFontButton.Text = "Font"
    '
    'toolFontLabel
    '
    Me.toolFontLabel.Name = "toolFontLabel"
    Me.toolFontLabel.Size = New System.Drawing.Size(66, 22)
    Me.toolFontLabel.Text = "Font Name"
    Me.toolFontLabel.ToolTipText = "Current Font"
    '
    'MiserSimpleRTFEditor
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.rtfBox)
    Me.Controls.Add(Me.ToolBar)
    Me.Name = "MiserSimpleRTFEditor"
    Me.Size = New System.Drawing.Size(514, 153)
    Me.ToolBar.ResumeLayout(False)
    Me.ToolBar.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents rtfBox As System.Windows.Forms.RichTextBox
  Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
  Friend WithEvents toolBoldButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents toolItalicButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents toolFontButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents toolFontLabel As System.Windows.Forms.ToolStripLabel
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents toolColorSplit As System.Windows.Forms.ToolStripSplitButton

End Class
