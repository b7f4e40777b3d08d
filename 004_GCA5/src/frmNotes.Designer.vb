<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNotes))
        Me.rtfDescription = New System.Windows.Forms.RichTextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.toolStrip = New System.Windows.Forms.ToolStrip()
        Me.toolbitFont = New System.Windows.Forms.ToolStripButton()
        Me.toolbitCurrentFont = New System.Windows.Forms.ToolStripButton()
        Me.toolbitFontSize = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolbitBold = New System.Windows.Forms.ToolStripButton()
        Me.toolbitItalic = New System.Windows.Forms.ToolStripButton()
        Me.toolbitUnderline = New System.Windows.Forms.ToolStripButton()
        Me.toolbitStrikethru = New System.Windows.Forms.ToolStripButton()
        Me.tabSections = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.rtfNotes = New System.Windows.Forms.RichTextBox()
        Me.toolStrip.SuspendLayout()
        CType(Me.tabSections, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSections.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtfDescription
        '
        Me.rtfDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfDescription.Location = New System.Drawing.Point(0, 0)
        Me.rtfDescription.Name = "rtfDescription"
        Me.rtfDescription.Size = New System.Drawing.Size(369, 209)
        Me.rtfDescription.TabIndex = 0
        Me.rtfDescription.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(284, 274)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(203, 274)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'toolStrip
        '
        Me.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolbitFont, Me.toolbitCurrentFont, Me.toolbitFontSize, Me.ToolStripSeparator1, Me.toolbitBold, Me.toolbitItalic, Me.toolbitUnderline, Me.toolbitStrikethru})
        Me.toolStrip.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip.Name = "toolStrip"
        Me.toolStrip.Size = New System.Drawing.Size(371, 31)
        Me.toolStrip.TabIndex = 4
        Me.toolStrip.Text = "ToolStrip1"
        '
        'toolbitFont
        '
        Me.toolbitFont.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitFont.Image = My.Resources.Resources.toolbit_24a_font
        Me.toolbitFont.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitFont.Name = "toolbitFont"
        Me.toolbitFont.Size = New System.Drawing.Size(28, 28)
        Me.toolbitFont.Text = "Change Font..."
        '
        'toolbitCurrentFont
        '
        Me.toolbitCurrentFont.AutoSize = False
        Me.toolbitCurrentFont.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolbitCurrentFont.Image = My.Resources.Resources.toolbit_24a_font
        Me.toolbitCurrentFont.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitCurrentFont.Name = "toolbitCurrentFont"
        Me.toolbitCurrentFont.Size = New System.Drawing.Size(125, 28)
        Me.toolbitCurrentFont.Text = "Times New Roman"
        Me.toolbitCurrentFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolbitFontSize
        '
        Me.toolbitFontSize.AutoSize = False
        Me.toolbitFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolbitFontSize.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "14", "18", "20"})
        Me.toolbitFontSize.Name = "toolbitFontSize"
        Me.toolbitFontSize.Size = New System.Drawing.Size(35, 23)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'toolbitBold
        '
        Me.toolbitBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitBold.Image = My.Resources.Resources.toolbit_24a_bold
        Me.toolbitBold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitBold.Name = "toolbitBold"
        Me.toolbitBold.Size = New System.Drawing.Size(28, 28)
        Me.toolbitBold.Text = "Bold"
        '
        'toolbitItalic
        '
        Me.toolbitItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitItalic.Image = My.Resources.Resources.toolbit_24a_italic
        Me.toolbitItalic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitItalic.Name = "toolbitItalic"
        Me.toolbitItalic.Size = New System.Drawing.Size(28, 28)
        Me.toolbitItalic.Text = "Italic"
        '
        'toolbitUnderline
        '
        Me.toolbitUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitUnderline.Image = My.Resources.Resources.toolbit_24a_underline
        Me.toolbitUnderline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitUnderline.Name = "toolbitUnderline"
        Me.toolbitUnderline.Size = New System.Drawing.Size(28, 28)
        Me.toolbitUnderline.Text = "Underline"
        '
        'toolbitStrikethru
        '
        Me.toolbitStrikethru.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitStrikethru.Image = My.Resources.Resources.toolbit_24a_strikeout
        Me.toolbitStrikethru.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitStrikethru.Name = "toolbitStrikethru"
        Me.toolbitStrikethru.Size = New System.Drawing.Size(28, 28)
        Me.toolbitStrikethru.Text = "Strike-out"
        '
        'tabSections
        '
        Me.tabSections.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabSections.Controls.Add(Me.C1DockingTabPage1)
        Me.tabSections.Controls.Add(Me.C1DockingTabPage2)
        Me.tabSections.Location = New System.Drawing.Point(0, 34)
        Me.tabSections.Name = "tabSections"
        Me.tabSections.Size = New System.Drawing.Size(371, 234)
        Me.tabSections.TabIndex = 0
        Me.tabSections.TabStyle = CType(7, C1.Win.C1Command.TabStyleEnum)
        Me.tabSections.VisualStyle = CType(4, C1.Win.C1Command.VisualStyle)
        Me.tabSections.VisualStyleBase = CType(4, C1.Win.C1Command.VisualStyle)
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.rtfDescription)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(369, 209)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Description"
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.rtfNotes)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(369, 209)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "Notes"
        '
        'rtfNotes
        '
        Me.rtfNotes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfNotes.Location = New System.Drawing.Point(3, 3)
        Me.rtfNotes.Name = "rtfNotes"
        Me.rtfNotes.Size = New System.Drawing.Size(363, 203)
        Me.rtfNotes.TabIndex = 1
        Me.rtfNotes.Text = ""
        '
        'frmNotes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(371, 309)
        Me.Controls.Add(Me.tabSections)
        Me.Controls.Add(Me.toolStrip)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNotes"
        Me.Text = "Description & Notes"
        Me.toolStrip.ResumeLayout(False)
        Me.toolStrip.PerformLayout()
        CType(Me.tabSections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSections.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtfDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents toolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents toolbitFontSize As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents toolbitBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitUnderline As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitStrikethru As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitFont As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tabSections As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents rtfNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents toolbitCurrentFont As System.Windows.Forms.ToolStripButton
End Class
