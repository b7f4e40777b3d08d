<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrClassicTraitAttributes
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrClassicTraitAttributes))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.pnlCharStuff = New System.Windows.Forms.Panel
        Me.lstCharList = New System.Windows.Forms.ListBox
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRightClickEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightClickIncrement = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickDecrement = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRightclickNewAttribute = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlCharacterItems = New System.Windows.Forms.Panel
        Me.lblCharacterItems = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.usrEditButtons = New GCA5.usrCharacterEditTools
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.pnlGenInfo = New System.Windows.Forms.Panel
        Me.btnOptions = New System.Windows.Forms.Button
        Me.lblSpacer = New System.Windows.Forms.Label
        Me.pnlAllTraits = New System.Windows.Forms.Panel
        Me.lstAllTraits = New System.Windows.Forms.ListBox
        Me.pnlAllCharItems = New System.Windows.Forms.Panel
        Me.lblAllCharacterItems = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.usrEditButtons2 = New GCA5.usrCharacterEditTools
        Me.pnlCategory = New System.Windows.Forms.Panel
        Me.comboCats = New System.Windows.Forms.ComboBox
        Me.btnCustomize = New System.Windows.Forms.Button
        Me.pnlWarning = New System.Windows.Forms.Panel
        Me.lblResync = New GCA5.MiserWarningLabel
        Me.lblLib = New GCA5.MiserWarningLabel
        Me.lblChar = New GCA5.MiserWarningLabel
        Me.boxInfo = New GCA5.BoxGeneralInfoShell_Plugin
        Me.boxMove = New GCA5.BoxMoveInfoShell_Plugin
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlCharStuff.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlCharacterItems.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.pnlGenInfo.SuspendLayout()
        Me.pnlAllTraits.SuspendLayout()
        Me.pnlAllCharItems.SuspendLayout()
        Me.pnlCategory.SuspendLayout()
        Me.pnlWarning.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlCharStuff)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(721, 566)
        Me.SplitContainer1.SplitterDistance = 231
        Me.SplitContainer1.TabIndex = 0
        '
        'pnlCharStuff
        '
        Me.pnlCharStuff.BackColor = System.Drawing.Color.Black
        Me.pnlCharStuff.Controls.Add(Me.lstCharList)
        Me.pnlCharStuff.Controls.Add(Me.pnlCharacterItems)
        Me.pnlCharStuff.Controls.Add(Me.usrEditButtons)
        Me.pnlCharStuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCharStuff.ForeColor = System.Drawing.Color.White
        Me.pnlCharStuff.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharStuff.Name = "pnlCharStuff"
        Me.pnlCharStuff.Size = New System.Drawing.Size(231, 566)
        Me.pnlCharStuff.TabIndex = 62
        '
        'lstCharList
        '
        Me.lstCharList.AllowDrop = True
        Me.lstCharList.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstCharList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCharList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstCharList.FormattingEnabled = True
        Me.lstCharList.IntegralHeight = False
        Me.lstCharList.Location = New System.Drawing.Point(0, 34)
        Me.lstCharList.Name = "lstCharList"
        Me.lstCharList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCharList.Size = New System.Drawing.Size(231, 506)
        Me.lstCharList.TabIndex = 60
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickEdit, Me.ToolStripSeparator18, Me.mnuRightClickIncrement, Me.mnuRightClickDecrement, Me.ToolStripSeparator1, Me.mnuRightclickNewAttribute})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(194, 136)
        '
        'mnuRightClickEdit
        '
        Me.mnuRightClickEdit.Image = My.Resources.toolbit_24_edit
        Me.mnuRightClickEdit.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickEdit.Name = "mnuRightClickEdit"
        Me.mnuRightClickEdit.Size = New System.Drawing.Size(193, 30)
        Me.mnuRightClickEdit.Text = "&Edit"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(190, 6)
        '
        'mnuRightClickIncrement
        '
        Me.mnuRightClickIncrement.Image = My.Resources.toolbit_24_plus
        Me.mnuRightClickIncrement.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickIncrement.Name = "mnuRightClickIncrement"
        Me.mnuRightClickIncrement.Size = New System.Drawing.Size(193, 30)
        Me.mnuRightClickIncrement.Text = "&Increment"
        '
        'mnuRightClickDecrement
        '
        Me.mnuRightClickDecrement.Image = My.Resources.toolbit_24_minus
        Me.mnuRightClickDecrement.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickDecrement.Name = "mnuRightClickDecrement"
        Me.mnuRightClickDecrement.Size = New System.Drawing.Size(193, 30)
        Me.mnuRightClickDecrement.Text = "&Decrement"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(190, 6)
        '
        'mnuRightclickNewAttribute
        '
        Me.mnuRightclickNewAttribute.Name = "mnuRightclickNewAttribute"
        Me.mnuRightclickNewAttribute.Size = New System.Drawing.Size(193, 30)
        Me.mnuRightclickNewAttribute.Text = "Create &New Attribute"
        '
        'pnlCharacterItems
        '
        Me.pnlCharacterItems.Controls.Add(Me.lblCharacterItems)
        Me.pnlCharacterItems.Controls.Add(Me.Label4)
        Me.pnlCharacterItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCharacterItems.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharacterItems.Name = "pnlCharacterItems"
        Me.pnlCharacterItems.Size = New System.Drawing.Size(231, 34)
        Me.pnlCharacterItems.TabIndex = 12
        '
        'lblCharacterItems
        '
        Me.lblCharacterItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCharacterItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCharacterItems.ImageIndex = 0
        Me.lblCharacterItems.Location = New System.Drawing.Point(24, 0)
        Me.lblCharacterItems.Name = "lblCharacterItems"
        Me.lblCharacterItems.Size = New System.Drawing.Size(207, 34)
        Me.lblCharacterItems.TabIndex = 8
        Me.lblCharacterItems.Text = "Attributes"
        Me.lblCharacterItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.ImageIndex = 2
        Me.Label4.ImageList = Me.ImageList1
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 34)
        Me.Label4.TabIndex = 9
        Me.Label4.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "pelrovan's books.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Help-4.Bmp")
        Me.ImageList1.Images.SetKeyName(2, "User.Bmp")
        '
        'usrEditButtons
        '
        Me.usrEditButtons.AutoSize = True
        Me.usrEditButtons.ButtonDecrementEnabled = True
        Me.usrEditButtons.ButtonEditEnabled = False
        Me.usrEditButtons.ButtonIncrementEnabled = True
        Me.usrEditButtons.ButtonModifiersEnabled = False
        Me.usrEditButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.usrEditButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.usrEditButtons.Location = New System.Drawing.Point(0, 540)
        Me.usrEditButtons.Name = "usrEditButtons"
        Me.usrEditButtons.Size = New System.Drawing.Size(231, 26)
        Me.usrEditButtons.TabIndex = 61
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer2.Panel1.Controls.Add(Me.pnlGenInfo)
        Me.SplitContainer2.Panel1MinSize = 5
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.pnlAllTraits)
        Me.SplitContainer2.Panel2.Controls.Add(Me.pnlCategory)
        Me.SplitContainer2.Size = New System.Drawing.Size(486, 566)
        Me.SplitContainer2.SplitterDistance = 269
        Me.SplitContainer2.TabIndex = 64
        '
        'pnlGenInfo
        '
        Me.pnlGenInfo.AutoScroll = True
        Me.pnlGenInfo.Controls.Add(Me.boxMove)
        Me.pnlGenInfo.Controls.Add(Me.boxInfo)
        Me.pnlGenInfo.Controls.Add(Me.btnOptions)
        Me.pnlGenInfo.Controls.Add(Me.lblSpacer)
        Me.pnlGenInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGenInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlGenInfo.Name = "pnlGenInfo"
        Me.pnlGenInfo.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlGenInfo.Size = New System.Drawing.Size(269, 566)
        Me.pnlGenInfo.TabIndex = 0
        '
        'btnOptions
        '
        Me.btnOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.Location = New System.Drawing.Point(3, 544)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(263, 22)
        Me.btnOptions.TabIndex = 11
        Me.btnOptions.Text = "Create New Attribute"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'lblSpacer
        '
        Me.lblSpacer.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpacer.Location = New System.Drawing.Point(3, 0)
        Me.lblSpacer.MinimumSize = New System.Drawing.Size(75, 0)
        Me.lblSpacer.Name = "lblSpacer"
        Me.lblSpacer.Size = New System.Drawing.Size(263, 5)
        Me.lblSpacer.TabIndex = 2
        '
        'pnlAllTraits
        '
        Me.pnlAllTraits.BackColor = System.Drawing.Color.Black
        Me.pnlAllTraits.Controls.Add(Me.lstAllTraits)
        Me.pnlAllTraits.Controls.Add(Me.pnlAllCharItems)
        Me.pnlAllTraits.Controls.Add(Me.usrEditButtons2)
        Me.pnlAllTraits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAllTraits.ForeColor = System.Drawing.Color.White
        Me.pnlAllTraits.Location = New System.Drawing.Point(0, 30)
        Me.pnlAllTraits.Name = "pnlAllTraits"
        Me.pnlAllTraits.Size = New System.Drawing.Size(213, 536)
        Me.pnlAllTraits.TabIndex = 63
        '
        'lstAllTraits
        '
        Me.lstAllTraits.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstAllTraits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAllTraits.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstAllTraits.FormattingEnabled = True
        Me.lstAllTraits.IntegralHeight = False
        Me.lstAllTraits.Location = New System.Drawing.Point(0, 34)
        Me.lstAllTraits.Name = "lstAllTraits"
        Me.lstAllTraits.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAllTraits.Size = New System.Drawing.Size(213, 476)
        Me.lstAllTraits.TabIndex = 60
        '
        'pnlAllCharItems
        '
        Me.pnlAllCharItems.Controls.Add(Me.lblAllCharacterItems)
        Me.pnlAllCharItems.Controls.Add(Me.Label2)
        Me.pnlAllCharItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAllCharItems.Location = New System.Drawing.Point(0, 0)
        Me.pnlAllCharItems.Name = "pnlAllCharItems"
        Me.pnlAllCharItems.Size = New System.Drawing.Size(213, 34)
        Me.pnlAllCharItems.TabIndex = 12
        '
        'lblAllCharacterItems
        '
        Me.lblAllCharacterItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAllCharacterItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAllCharacterItems.ImageIndex = 0
        Me.lblAllCharacterItems.Location = New System.Drawing.Point(24, 0)
        Me.lblAllCharacterItems.Name = "lblAllCharacterItems"
        Me.lblAllCharacterItems.Size = New System.Drawing.Size(189, 34)
        Me.lblAllCharacterItems.TabIndex = 8
        Me.lblAllCharacterItems.Text = "All Attributes"
        Me.lblAllCharacterItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.ImageIndex = 2
        Me.Label2.ImageList = Me.ImageList1
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 34)
        Me.Label2.TabIndex = 9
        Me.Label2.Visible = False
        '
        'usrEditButtons2
        '
        Me.usrEditButtons2.AutoSize = True
        Me.usrEditButtons2.ButtonDecrementEnabled = True
        Me.usrEditButtons2.ButtonEditEnabled = False
        Me.usrEditButtons2.ButtonIncrementEnabled = True
        Me.usrEditButtons2.ButtonModifiersEnabled = False
        Me.usrEditButtons2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.usrEditButtons2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.usrEditButtons2.Location = New System.Drawing.Point(0, 510)
        Me.usrEditButtons2.Name = "usrEditButtons2"
        Me.usrEditButtons2.Size = New System.Drawing.Size(213, 26)
        Me.usrEditButtons2.TabIndex = 61
        '
        'pnlCategory
        '
        Me.pnlCategory.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCategory.Controls.Add(Me.comboCats)
        Me.pnlCategory.Controls.Add(Me.btnCustomize)
        Me.pnlCategory.Controls.Add(Me.pnlWarning)
        Me.pnlCategory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCategory.Location = New System.Drawing.Point(0, 0)
        Me.pnlCategory.Name = "pnlCategory"
        Me.pnlCategory.Size = New System.Drawing.Size(213, 30)
        Me.pnlCategory.TabIndex = 64
        '
        'comboCats
        '
        Me.comboCats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboCats.FormattingEnabled = True
        Me.comboCats.Location = New System.Drawing.Point(3, 3)
        Me.comboCats.Name = "comboCats"
        Me.comboCats.Size = New System.Drawing.Size(126, 21)
        Me.comboCats.TabIndex = 15
        '
        'btnCustomize
        '
        Me.btnCustomize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCustomize.Enabled = False
        Me.btnCustomize.Location = New System.Drawing.Point(135, 1)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(75, 23)
        Me.btnCustomize.TabIndex = 16
        Me.btnCustomize.Text = "Customize..."
        Me.btnCustomize.UseVisualStyleBackColor = True
        '
        'pnlWarning
        '
        Me.pnlWarning.BackColor = System.Drawing.SystemColors.Info
        Me.pnlWarning.Controls.Add(Me.lblResync)
        Me.pnlWarning.Controls.Add(Me.lblLib)
        Me.pnlWarning.Controls.Add(Me.lblChar)
        Me.pnlWarning.ForeColor = System.Drawing.SystemColors.InfoText
        Me.pnlWarning.Location = New System.Drawing.Point(37, 0)
        Me.pnlWarning.Name = "pnlWarning"
        Me.pnlWarning.Size = New System.Drawing.Size(604, 66)
        Me.pnlWarning.TabIndex = 20
        '
        'lblResync
        '
        Me.lblResync.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblResync.Image = My.Resources.alpha_16_information
        Me.lblResync.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblResync.Location = New System.Drawing.Point(384, 0)
        Me.lblResync.Name = "lblResync"
        Me.lblResync.ScaleImage = False
        Me.lblResync.Size = New System.Drawing.Size(192, 39)
        Me.lblResync.TabIndex = 2
        Me.lblResync.Text = "You should consider Resynchronizing this character if you continue to use this li" & _
            "brary."
        '
        'lblLib
        '
        Me.lblLib.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLib.Image = My.Resources.alpha_16_books
        Me.lblLib.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblLib.Location = New System.Drawing.Point(192, 0)
        Me.lblLib.Name = "lblLib"
        Me.lblLib.ScaleImage = False
        Me.lblLib.Size = New System.Drawing.Size(192, 26)
        Me.lblLib.TabIndex = 1
        Me.lblLib.Text = "These categories are found only in the library."
        '
        'lblChar
        '
        Me.lblChar.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblChar.Image = My.Resources.alpha_16_user_red
        Me.lblChar.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.lblChar.Location = New System.Drawing.Point(0, 0)
        Me.lblChar.Name = "lblChar"
        Me.lblChar.ScaleImage = False
        Me.lblChar.Size = New System.Drawing.Size(192, 26)
        Me.lblChar.TabIndex = 0
        Me.lblChar.Text = "These categories are found only in the character."
        '
        'boxInfo
        '
        Me.boxInfo.BorderWidth = 5
        Me.boxInfo.Character = Nothing
        Me.boxInfo.ColumnSpan = 0
        Me.boxInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.boxInfo.InstanceKey = Nothing
        Me.boxInfo.Location = New System.Drawing.Point(3, 5)
        Me.boxInfo.Name = "boxInfo"
        Me.boxInfo.Size = New System.Drawing.Size(263, 402)
        Me.boxInfo.TabIndex = 12
        Me.boxInfo.Title = "General Information"
        Me.boxInfo.TraitType = Nothing
        '
        'boxMove
        '
        Me.boxMove.BorderWidth = 5
        Me.boxMove.Character = Nothing
        Me.boxMove.ColumnSpan = 0
        Me.boxMove.Dock = System.Windows.Forms.DockStyle.Top
        Me.boxMove.InstanceKey = Nothing
        Me.boxMove.Location = New System.Drawing.Point(3, 407)
        Me.boxMove.Name = "boxMove"
        Me.boxMove.ShadeAltLines = True
        Me.boxMove.Size = New System.Drawing.Size(263, 45)
        Me.boxMove.TabIndex = 13
        Me.boxMove.Title = "Encumbrance & Move"
        Me.boxMove.TraitType = Nothing
        '
        'usrClassicTraitAttributes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "usrClassicTraitAttributes"
        Me.Size = New System.Drawing.Size(721, 566)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlCharStuff.ResumeLayout(False)
        Me.pnlCharStuff.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlCharacterItems.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.pnlGenInfo.ResumeLayout(False)
        Me.pnlAllTraits.ResumeLayout(False)
        Me.pnlAllTraits.PerformLayout()
        Me.pnlAllCharItems.ResumeLayout(False)
        Me.pnlCategory.ResumeLayout(False)
        Me.pnlWarning.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlCharStuff As System.Windows.Forms.Panel
    Friend WithEvents lstCharList As System.Windows.Forms.ListBox
    Friend WithEvents pnlCharacterItems As System.Windows.Forms.Panel
    Friend WithEvents lblCharacterItems As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents usrEditButtons As GCA5.usrCharacterEditTools
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlGenInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlAllTraits As System.Windows.Forms.Panel
    Friend WithEvents lstAllTraits As System.Windows.Forms.ListBox
    Friend WithEvents pnlAllCharItems As System.Windows.Forms.Panel
    Friend WithEvents lblAllCharacterItems As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents usrEditButtons2 As GCA5.usrCharacterEditTools
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRightClickEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickIncrement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickDecrement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents pnlCategory As System.Windows.Forms.Panel
    Friend WithEvents comboCats As System.Windows.Forms.ComboBox
    Friend WithEvents btnCustomize As System.Windows.Forms.Button
    Friend WithEvents pnlWarning As System.Windows.Forms.Panel
    Friend WithEvents lblResync As GCA5.MiserWarningLabel
    Friend WithEvents lblLib As GCA5.MiserWarningLabel
    Friend WithEvents lblChar As GCA5.MiserWarningLabel
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightclickNewAttribute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents boxInfo As GCA5.BoxGeneralInfoShell_Plugin
    Friend WithEvents boxMove As GCA5.BoxMoveInfoShell_Plugin

End Class
