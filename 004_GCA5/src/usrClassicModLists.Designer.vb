<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrClassicModLists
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrClassicModLists))
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lblCharacterItems = New System.Windows.Forms.Label
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Option1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Option2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Option3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlCharacterItems = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator
        Me.comboCats = New System.Windows.Forms.ComboBox
        Me.btnCustomize = New System.Windows.Forms.Button
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.lstSysList = New System.Windows.Forms.ListBox
        Me.pnlLibraryItems = New System.Windows.Forms.Panel
        Me.lblLibraryItems = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlSysStuff = New System.Windows.Forms.Panel
        Me.pnlLibrary = New System.Windows.Forms.Panel
        Me.splitTraitsClassic = New System.Windows.Forms.SplitContainer
        Me.pnlCharStuff = New System.Windows.Forms.Panel
        Me.lstCharList = New System.Windows.Forms.ListBox
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRightClickEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickIncrement = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRightClickDecrement = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurightclickDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlCategory = New System.Windows.Forms.Panel
        Me.lblModsForValue = New System.Windows.Forms.Label
        Me.lblModsFor = New System.Windows.Forms.Label
        Me.usrEditButtons = New GCA5.usrCharacterEditTools
        Me.pnlButtons.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.pnlCharacterItems.SuspendLayout()
        Me.pnlLibraryItems.SuspendLayout()
        Me.pnlSysStuff.SuspendLayout()
        Me.pnlLibrary.SuspendLayout()
        CType(Me.splitTraitsClassic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitTraitsClassic.Panel1.SuspendLayout()
        Me.splitTraitsClassic.Panel2.SuspendLayout()
        Me.splitTraitsClassic.SuspendLayout()
        Me.pnlCharStuff.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlCategory.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.Controls.Add(Me.btnRemove)
        Me.pnlButtons.Controls.Add(Me.btnAdd)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtons.Location = New System.Drawing.Point(283, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(84, 365)
        Me.pnlButtons.TabIndex = 12
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(4, 62)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(77, 22)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "&Remove <<<"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(4, 34)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(77, 22)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "&Add >>>"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lblCharacterItems
        '
        Me.lblCharacterItems.ContextMenuStrip = Me.ContextMenuStrip2
        Me.lblCharacterItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCharacterItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCharacterItems.ImageIndex = 0
        Me.lblCharacterItems.Location = New System.Drawing.Point(24, 0)
        Me.lblCharacterItems.Name = "lblCharacterItems"
        Me.lblCharacterItems.Size = New System.Drawing.Size(275, 34)
        Me.lblCharacterItems.TabIndex = 8
        Me.lblCharacterItems.Text = "Applied Modifiers"
        Me.lblCharacterItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Option1ToolStripMenuItem, Me.Option2ToolStripMenuItem, Me.Option3ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(121, 70)
        '
        'Option1ToolStripMenuItem
        '
        Me.Option1ToolStripMenuItem.Image = My.Resources.Resources.button_16_indicate_down
        Me.Option1ToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.Option1ToolStripMenuItem.Name = "Option1ToolStripMenuItem"
        Me.Option1ToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.Option1ToolStripMenuItem.Text = "Option 1"
        '
        'Option2ToolStripMenuItem
        '
        Me.Option2ToolStripMenuItem.Image = My.Resources.Resources.button_16_indicate_down2
        Me.Option2ToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.Option2ToolStripMenuItem.Name = "Option2ToolStripMenuItem"
        Me.Option2ToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.Option2ToolStripMenuItem.Text = "Option 2"
        '
        'Option3ToolStripMenuItem
        '
        Me.Option3ToolStripMenuItem.Image = My.Resources.Resources.button_16_indicate_down3
        Me.Option3ToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.Option3ToolStripMenuItem.Name = "Option3ToolStripMenuItem"
        Me.Option3ToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.Option3ToolStripMenuItem.Text = "Option 3"
        '
        'pnlCharacterItems
        '
        Me.pnlCharacterItems.Controls.Add(Me.lblCharacterItems)
        Me.pnlCharacterItems.Controls.Add(Me.Label4)
        Me.pnlCharacterItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCharacterItems.Location = New System.Drawing.Point(2, 2)
        Me.pnlCharacterItems.Name = "pnlCharacterItems"
        Me.pnlCharacterItems.Size = New System.Drawing.Size(299, 34)
        Me.pnlCharacterItems.TabIndex = 12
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
        Me.ImageList1.Images.SetKeyName(0, "author's books.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Help-4.Bmp")
        Me.ImageList1.Images.SetKeyName(2, "User.Bmp")
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(137, 6)
        '
        'comboCats
        '
        Me.comboCats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboCats.FormattingEnabled = True
        Me.comboCats.Location = New System.Drawing.Point(3, 31)
        Me.comboCats.Name = "comboCats"
        Me.comboCats.Size = New System.Drawing.Size(587, 21)
        Me.comboCats.TabIndex = 15
        '
        'btnCustomize
        '
        Me.btnCustomize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCustomize.Enabled = False
        Me.btnCustomize.Location = New System.Drawing.Point(596, 29)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(75, 23)
        Me.btnCustomize.TabIndex = 16
        Me.btnCustomize.Text = "Customize..."
        Me.btnCustomize.UseVisualStyleBackColor = True
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(137, 6)
        '
        'lstSysList
        '
        Me.lstSysList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSysList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstSysList.FormattingEnabled = True
        Me.lstSysList.IntegralHeight = False
        Me.lstSysList.Location = New System.Drawing.Point(2, 36)
        Me.lstSysList.Name = "lstSysList"
        Me.lstSysList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSysList.Size = New System.Drawing.Size(279, 327)
        Me.lstSysList.TabIndex = 12
        '
        'pnlLibraryItems
        '
        Me.pnlLibraryItems.Controls.Add(Me.lblLibraryItems)
        Me.pnlLibraryItems.Controls.Add(Me.Label2)
        Me.pnlLibraryItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLibraryItems.Location = New System.Drawing.Point(2, 2)
        Me.pnlLibraryItems.Name = "pnlLibraryItems"
        Me.pnlLibraryItems.Size = New System.Drawing.Size(279, 34)
        Me.pnlLibraryItems.TabIndex = 11
        '
        'lblLibraryItems
        '
        Me.lblLibraryItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLibraryItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLibraryItems.ImageIndex = 0
        Me.lblLibraryItems.Location = New System.Drawing.Point(24, 0)
        Me.lblLibraryItems.Name = "lblLibraryItems"
        Me.lblLibraryItems.Size = New System.Drawing.Size(255, 34)
        Me.lblLibraryItems.TabIndex = 8
        Me.lblLibraryItems.Text = "Applicable Modifiers"
        Me.lblLibraryItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Image = My.Resources.Resources.alpha_24_books
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 34)
        Me.Label2.TabIndex = 9
        '
        'pnlSysStuff
        '
        Me.pnlSysStuff.BackColor = System.Drawing.Color.Black
        Me.pnlSysStuff.Controls.Add(Me.lstSysList)
        Me.pnlSysStuff.Controls.Add(Me.pnlLibraryItems)
        Me.pnlSysStuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSysStuff.ForeColor = System.Drawing.Color.White
        Me.pnlSysStuff.Location = New System.Drawing.Point(0, 0)
        Me.pnlSysStuff.Name = "pnlSysStuff"
        Me.pnlSysStuff.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlSysStuff.Size = New System.Drawing.Size(283, 365)
        Me.pnlSysStuff.TabIndex = 13
        '
        'pnlLibrary
        '
        Me.pnlLibrary.Controls.Add(Me.pnlSysStuff)
        Me.pnlLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLibrary.Location = New System.Drawing.Point(0, 0)
        Me.pnlLibrary.Name = "pnlLibrary"
        Me.pnlLibrary.Size = New System.Drawing.Size(283, 365)
        Me.pnlLibrary.TabIndex = 13
        '
        'splitTraitsClassic
        '
        Me.splitTraitsClassic.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitTraitsClassic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitTraitsClassic.Location = New System.Drawing.Point(0, 58)
        Me.splitTraitsClassic.Name = "splitTraitsClassic"
        '
        'splitTraitsClassic.Panel1
        '
        Me.splitTraitsClassic.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.splitTraitsClassic.Panel1.Controls.Add(Me.pnlLibrary)
        Me.splitTraitsClassic.Panel1.Controls.Add(Me.pnlButtons)
        '
        'splitTraitsClassic.Panel2
        '
        Me.splitTraitsClassic.Panel2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.splitTraitsClassic.Panel2.Controls.Add(Me.pnlCharStuff)
        Me.splitTraitsClassic.Size = New System.Drawing.Size(674, 365)
        Me.splitTraitsClassic.SplitterDistance = 367
        Me.splitTraitsClassic.TabIndex = 18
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
        Me.pnlCharStuff.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlCharStuff.Size = New System.Drawing.Size(303, 365)
        Me.pnlCharStuff.TabIndex = 61
        '
        'lstCharList
        '
        Me.lstCharList.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstCharList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCharList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstCharList.FormattingEnabled = True
        Me.lstCharList.IntegralHeight = False
        Me.lstCharList.Location = New System.Drawing.Point(2, 36)
        Me.lstCharList.Name = "lstCharList"
        Me.lstCharList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCharList.Size = New System.Drawing.Size(299, 301)
        Me.lstCharList.TabIndex = 60
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClickEdit, Me.ToolStripSeparator18, Me.mnuRightClickIncrement, Me.mnuRightClickDecrement, Me.ToolStripSeparator24, Me.mnurightclickDelete})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(141, 136)
        '
        'mnuRightClickEdit
        '
        Me.mnuRightClickEdit.Image = My.Resources.Resources.toolbit_24_edit
        Me.mnuRightClickEdit.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickEdit.Name = "mnuRightClickEdit"
        Me.mnuRightClickEdit.Size = New System.Drawing.Size(140, 30)
        Me.mnuRightClickEdit.Text = "Edit"
        '
        'mnuRightClickIncrement
        '
        Me.mnuRightClickIncrement.Image = My.Resources.Resources.toolbit_24_plus
        Me.mnuRightClickIncrement.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickIncrement.Name = "mnuRightClickIncrement"
        Me.mnuRightClickIncrement.Size = New System.Drawing.Size(140, 30)
        Me.mnuRightClickIncrement.Text = "Increment"
        '
        'mnuRightClickDecrement
        '
        Me.mnuRightClickDecrement.Image = My.Resources.Resources.toolbit_24_minus
        Me.mnuRightClickDecrement.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuRightClickDecrement.Name = "mnuRightClickDecrement"
        Me.mnuRightClickDecrement.Size = New System.Drawing.Size(140, 30)
        Me.mnuRightClickDecrement.Text = "Decrement"
        '
        'mnurightclickDelete
        '
        Me.mnurightclickDelete.Image = My.Resources.Resources.toolbit_24_delete
        Me.mnurightclickDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnurightclickDelete.Name = "mnurightclickDelete"
        Me.mnurightclickDelete.Size = New System.Drawing.Size(140, 30)
        Me.mnurightclickDelete.Text = "Delete"
        '
        'pnlCategory
        '
        Me.pnlCategory.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCategory.Controls.Add(Me.lblModsForValue)
        Me.pnlCategory.Controls.Add(Me.lblModsFor)
        Me.pnlCategory.Controls.Add(Me.comboCats)
        Me.pnlCategory.Controls.Add(Me.btnCustomize)
        Me.pnlCategory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCategory.Location = New System.Drawing.Point(0, 0)
        Me.pnlCategory.Name = "pnlCategory"
        Me.pnlCategory.Size = New System.Drawing.Size(674, 58)
        Me.pnlCategory.TabIndex = 19
        '
        'lblModsForValue
        '
        Me.lblModsForValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblModsForValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModsForValue.Location = New System.Drawing.Point(596, 3)
        Me.lblModsForValue.Name = "lblModsForValue"
        Me.lblModsForValue.Size = New System.Drawing.Size(75, 23)
        Me.lblModsForValue.TabIndex = 18
        Me.lblModsForValue.Text = "Label1"
        Me.lblModsForValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblModsFor
        '
        Me.lblModsFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblModsFor.AutoEllipsis = True
        Me.lblModsFor.BackColor = System.Drawing.SystemColors.Window
        Me.lblModsFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModsFor.Location = New System.Drawing.Point(3, 3)
        Me.lblModsFor.Name = "lblModsFor"
        Me.lblModsFor.Size = New System.Drawing.Size(587, 23)
        Me.lblModsFor.TabIndex = 17
        Me.lblModsFor.Text = "Label1"
        Me.lblModsFor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'usrEditButtons
        '
        Me.usrEditButtons.AutoSize = True
        Me.usrEditButtons.ButtonDecrementEnabled = True
        Me.usrEditButtons.ButtonEditEnabled = False
        Me.usrEditButtons.ButtonIncrementEnabled = True
        Me.usrEditButtons.ButtonModifiersEnabled = True
        Me.usrEditButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.usrEditButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.usrEditButtons.Location = New System.Drawing.Point(2, 337)
        Me.usrEditButtons.Name = "usrEditButtons"
        Me.usrEditButtons.Size = New System.Drawing.Size(299, 26)
        Me.usrEditButtons.TabIndex = 61
        '
        'usrClassicModLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitTraitsClassic)
        Me.Controls.Add(Me.pnlCategory)
        Me.Name = "usrClassicModLists"
        Me.Size = New System.Drawing.Size(674, 423)
        Me.pnlButtons.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.pnlCharacterItems.ResumeLayout(False)
        Me.pnlLibraryItems.ResumeLayout(False)
        Me.pnlSysStuff.ResumeLayout(False)
        Me.pnlLibrary.ResumeLayout(False)
        Me.splitTraitsClassic.Panel1.ResumeLayout(False)
        Me.splitTraitsClassic.Panel2.ResumeLayout(False)
        CType(Me.splitTraitsClassic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitTraitsClassic.ResumeLayout(False)
        Me.pnlCharStuff.ResumeLayout(False)
        Me.pnlCharStuff.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlCategory.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lblCharacterItems As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Option1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Option2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Option3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlCharacterItems As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents mnurightclickDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickDecrement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents comboCats As System.Windows.Forms.ComboBox
    Friend WithEvents btnCustomize As System.Windows.Forms.Button
    Friend WithEvents usrEditButtons As GCA5.usrCharacterEditTools
    Friend WithEvents mnuRightClickIncrement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstSysList As System.Windows.Forms.ListBox
    Friend WithEvents pnlLibraryItems As System.Windows.Forms.Panel
    Friend WithEvents lblLibraryItems As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlSysStuff As System.Windows.Forms.Panel
    Friend WithEvents pnlLibrary As System.Windows.Forms.Panel
    Friend WithEvents splitTraitsClassic As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlCharStuff As System.Windows.Forms.Panel
    Friend WithEvents lstCharList As System.Windows.Forms.ListBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pnlCategory As System.Windows.Forms.Panel
    Friend WithEvents lblModsFor As System.Windows.Forms.Label
    Friend WithEvents lblModsForValue As System.Windows.Forms.Label

End Class
