<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxAttackModes_Plugin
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
        Dim StringFormat1 As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.lblNothing = New System.Windows.Forms.Label()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.pnlNotes = New System.Windows.Forms.Panel()
        Me.bblNotes = New GCA5.MiserBBCodeLabel()
        Me.lblNotesHeader = New GCA5.MiserAutoHeightLabel()
        Me.lblSpacer = New System.Windows.Forms.Label()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.lblCharacterItems = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DoubleWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlSurface.SuspendLayout()
        Me.pnlNotes.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.PaleTurquoise
        Me.pnlSurface.Controls.Add(Me.lblNothing)
        Me.pnlSurface.Controls.Add(Me.lstBox)
        Me.pnlSurface.Controls.Add(Me.pnlNotes)
        Me.pnlSurface.Controls.Add(Me.pnlTop)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSurface.Size = New System.Drawing.Size(410, 244)
        Me.pnlSurface.TabIndex = 3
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
        Me.lstBox.FormattingEnabled = True
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(5, 39)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBox.Size = New System.Drawing.Size(400, 146)
        Me.lstBox.TabIndex = 0
        '
        'pnlNotes
        '
        Me.pnlNotes.Controls.Add(Me.bblNotes)
        Me.pnlNotes.Controls.Add(Me.lblNotesHeader)
        Me.pnlNotes.Controls.Add(Me.lblSpacer)
        Me.pnlNotes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNotes.Location = New System.Drawing.Point(5, 185)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(400, 54)
        Me.pnlNotes.TabIndex = 12
        '
        'bblNotes
        '
        Me.bblNotes.AccessibleName = "MiserBBCodeLabel1"
        Me.bblNotes.BackColor = System.Drawing.SystemColors.Window
        Me.bblNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.bblNotes.DrawLineRules = False
        Me.bblNotes.DrawTextBounds = False
        Me.bblNotes.Location = New System.Drawing.Point(0, 16)
        Me.bblNotes.Name = "bblNotes"
        Me.bblNotes.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.bblNotes.ParagraphExtraSpace = 0
        Me.bblNotes.ParagraphSpacingFactor = 1.1!
        Me.bblNotes.Size = New System.Drawing.Size(400, 15)
        StringFormat1.Alignment = System.Drawing.StringAlignment.Near
        StringFormat1.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
                    Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        StringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat1.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat1.Trimming = System.Drawing.StringTrimming.None
        Me.bblNotes.StringFormat = StringFormat1
        Me.bblNotes.TabIndex = 3
        Me.bblNotes.TabSpacing = 15
        Me.bblNotes.Text = "MiserBBCodeLabel1"
        '
        'lblNotesHeader
        '
        Me.lblNotesHeader.BackColor = System.Drawing.SystemColors.Window
        Me.lblNotesHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNotesHeader.Location = New System.Drawing.Point(0, 3)
        Me.lblNotesHeader.Name = "lblNotesHeader"
        Me.lblNotesHeader.Size = New System.Drawing.Size(400, 13)
        Me.lblNotesHeader.TabIndex = 0
        Me.lblNotesHeader.Text = "Notes"
        '
        'lblSpacer
        '
        Me.lblSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer.Location = New System.Drawing.Point(0, 0)
        Me.lblSpacer.Name = "lblSpacer"
        Me.lblSpacer.Size = New System.Drawing.Size(400, 3)
        Me.lblSpacer.TabIndex = 2
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnOptions)
        Me.pnlTop.Controls.Add(Me.lblCharacterItems)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(5, 5)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(400, 34)
        Me.pnlTop.TabIndex = 10
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.BackColor = System.Drawing.Color.LightSeaGreen
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Location = New System.Drawing.Point(381, 3)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(16, 16)
        Me.btnOptions.TabIndex = 10
        Me.btnOptions.UseVisualStyleBackColor = False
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
        Me.lblCharacterItems.Size = New System.Drawing.Size(400, 34)
        Me.lblCharacterItems.TabIndex = 9
        Me.lblCharacterItems.Text = "Character Items"
        Me.lblCharacterItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DoubleWidthToolStripMenuItem, Me.ToolStripSeparator1, Me.OptionsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 76)
        '
        'DoubleWidthToolStripMenuItem
        '
        Me.DoubleWidthToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DoubleWidthToolStripMenuItem.Name = "DoubleWidthToolStripMenuItem"
        Me.DoubleWidthToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DoubleWidthToolStripMenuItem.Text = "Double Width"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OptionsToolStripMenuItem.Text = "Options..."
        '
        'BoxAttackModes_Plugin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "BoxAttackModes_Plugin"
        Me.Size = New System.Drawing.Size(410, 244)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents lblNothing As System.Windows.Forms.Label
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents pnlNotes As System.Windows.Forms.Panel
    Friend WithEvents lblNotesHeader As MiserAutoHeightLabel
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents lblCharacterItems As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DoubleWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bblNotes As GCA5.MiserBBCodeLabel

End Class
