<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrLibraryPanel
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
        Me.pnlBackground = New System.Windows.Forms.Panel()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.menuLibraryRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuExcludeCats = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExcludeCatsFromAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlFilter = New System.Windows.Forms.Panel()
        Me.cmbFilter = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnClearFilter = New System.Windows.Forms.Button()
        Me.pnlNoShowCats = New System.Windows.Forms.Panel()
        Me.cmbCats = New System.Windows.Forms.ComboBox()
        Me.cmbTraits = New System.Windows.Forms.ComboBox()
        Me.panelLibraryButtons = New System.Windows.Forms.Panel()
        Me.btnAddTraits = New System.Windows.Forms.Button()
        Me.panelLibraryHeader = New System.Windows.Forms.Panel()
        Me.labelLibraryHeaderCaption = New System.Windows.Forms.Label()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.labelLibraryHeaderImage = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ReloadLibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowFilterBoxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mylistCloud = New GCA5.MiserCheckedListbox()
        Me.blockAddExplainer = New GCA5.MiserOptionsBlock()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.blockLibraryExplainer = New GCA5.MiserOptionsBlock()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MiserWarningLabel1 = New GCA5.MiserWarningLabel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.btnClearNoShowCats = New System.Windows.Forms.Button()
        Me.pnlBackground.SuspendLayout()
        Me.menuLibraryRightClick.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlNoShowCats.SuspendLayout()
        Me.panelLibraryButtons.SuspendLayout()
        Me.panelLibraryHeader.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.blockAddExplainer.SuspendLayout()
        Me.blockLibraryExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBackground
        '
        Me.pnlBackground.Controls.Add(Me.lstBox)
        Me.pnlBackground.Controls.Add(Me.pnlFilter)
        Me.pnlBackground.Controls.Add(Me.pnlNoShowCats)
        Me.pnlBackground.Controls.Add(Me.cmbCats)
        Me.pnlBackground.Controls.Add(Me.cmbTraits)
        Me.pnlBackground.Controls.Add(Me.panelLibraryButtons)
        Me.pnlBackground.Controls.Add(Me.blockLibraryExplainer)
        Me.pnlBackground.Controls.Add(Me.panelLibraryHeader)
        Me.pnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New System.Drawing.Size(238, 417)
        Me.pnlBackground.TabIndex = 0
        '
        'lstBox
        '
        Me.lstBox.ContextMenuStrip = Me.menuLibraryRightClick
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(0, 239)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBox.Size = New System.Drawing.Size(238, 27)
        Me.lstBox.TabIndex = 4
        '
        'menuLibraryRightClick
        '
        Me.menuLibraryRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExcludeCats, Me.mnuExcludeCatsFromAll})
        Me.menuLibraryRightClick.Name = "menuLibraryRightClick"
        Me.menuLibraryRightClick.Size = New System.Drawing.Size(192, 48)
        '
        'mnuExcludeCats
        '
        Me.mnuExcludeCats.Name = "mnuExcludeCats"
        Me.mnuExcludeCats.Size = New System.Drawing.Size(191, 22)
        Me.mnuExcludeCats.Text = "Exclude Trait Category"
        '
        'mnuExcludeCatsFromAll
        '
        Me.mnuExcludeCatsFromAll.Name = "mnuExcludeCatsFromAll"
        Me.mnuExcludeCatsFromAll.Size = New System.Drawing.Size(191, 22)
        Me.mnuExcludeCatsFromAll.Text = "Exclude Categories..."
        '
        'pnlFilter
        '
        Me.pnlFilter.AutoSize = True
        Me.pnlFilter.Controls.Add(Me.cmbFilter)
        Me.pnlFilter.Controls.Add(Me.Label4)
        Me.pnlFilter.Controls.Add(Me.btnClearFilter)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilter.Location = New System.Drawing.Point(0, 218)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(238, 21)
        Me.pnlFilter.TabIndex = 3
        '
        'cmbFilter
        '
        Me.cmbFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbFilter.FormattingEnabled = True
        Me.cmbFilter.Location = New System.Drawing.Point(39, 0)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.Size = New System.Drawing.Size(173, 21)
        Me.cmbFilter.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 21)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Filter"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClearFilter
        '
        Me.btnClearFilter.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClearFilter.FlatAppearance.BorderSize = 0
        Me.btnClearFilter.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnClearFilter.Image = My.Resources.Resources.alpha_16_delete
        Me.btnClearFilter.Location = New System.Drawing.Point(212, 0)
        Me.btnClearFilter.Name = "btnClearFilter"
        Me.btnClearFilter.Size = New System.Drawing.Size(26, 21)
        Me.btnClearFilter.TabIndex = 1
        Me.btnClearFilter.UseVisualStyleBackColor = True
        '
        'pnlNoShowCats
        '
        Me.pnlNoShowCats.AutoSize = True
        Me.pnlNoShowCats.Controls.Add(Me.mylistCloud)
        Me.pnlNoShowCats.Controls.Add(Me.btnClearNoShowCats)
        Me.pnlNoShowCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNoShowCats.Location = New System.Drawing.Point(0, 197)
        Me.pnlNoShowCats.Name = "pnlNoShowCats"
        Me.pnlNoShowCats.Size = New System.Drawing.Size(238, 21)
        Me.pnlNoShowCats.TabIndex = 18
        '
        'cmbCats
        '
        Me.cmbCats.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCats.FormattingEnabled = True
        Me.cmbCats.Location = New System.Drawing.Point(0, 176)
        Me.cmbCats.Name = "cmbCats"
        Me.cmbCats.Size = New System.Drawing.Size(238, 21)
        Me.cmbCats.TabIndex = 2
        '
        'cmbTraits
        '
        Me.cmbTraits.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbTraits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTraits.FormattingEnabled = True
        Me.cmbTraits.Items.AddRange(New Object() {"Cultural Familiarities", "Languages", "Advantages", "Perks", "Disadvantages", "Quirks", "Skills", "Spells", "Templates", "Equipment"})
        Me.cmbTraits.Location = New System.Drawing.Point(0, 155)
        Me.cmbTraits.Name = "cmbTraits"
        Me.cmbTraits.Size = New System.Drawing.Size(238, 21)
        Me.cmbTraits.TabIndex = 1
        '
        'panelLibraryButtons
        '
        Me.panelLibraryButtons.AutoSize = True
        Me.panelLibraryButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panelLibraryButtons.Controls.Add(Me.btnAddTraits)
        Me.panelLibraryButtons.Controls.Add(Me.blockAddExplainer)
        Me.panelLibraryButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelLibraryButtons.Location = New System.Drawing.Point(0, 266)
        Me.panelLibraryButtons.Name = "panelLibraryButtons"
        Me.panelLibraryButtons.Size = New System.Drawing.Size(238, 151)
        Me.panelLibraryButtons.TabIndex = 16
        '
        'btnAddTraits
        '
        Me.btnAddTraits.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAddTraits.Location = New System.Drawing.Point(0, 0)
        Me.btnAddTraits.Name = "btnAddTraits"
        Me.btnAddTraits.Size = New System.Drawing.Size(238, 22)
        Me.btnAddTraits.TabIndex = 0
        Me.btnAddTraits.Text = "Add >>>"
        Me.btnAddTraits.UseVisualStyleBackColor = True
        '
        'panelLibraryHeader
        '
        Me.panelLibraryHeader.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panelLibraryHeader.Controls.Add(Me.labelLibraryHeaderCaption)
        Me.panelLibraryHeader.Controls.Add(Me.btnOptions)
        Me.panelLibraryHeader.Controls.Add(Me.labelLibraryHeaderImage)
        Me.panelLibraryHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelLibraryHeader.Location = New System.Drawing.Point(0, 0)
        Me.panelLibraryHeader.Name = "panelLibraryHeader"
        Me.panelLibraryHeader.Size = New System.Drawing.Size(238, 26)
        Me.panelLibraryHeader.TabIndex = 11
        '
        'labelLibraryHeaderCaption
        '
        Me.labelLibraryHeaderCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelLibraryHeaderCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLibraryHeaderCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labelLibraryHeaderCaption.ImageIndex = 0
        Me.labelLibraryHeaderCaption.Location = New System.Drawing.Point(30, 0)
        Me.labelLibraryHeaderCaption.Name = "labelLibraryHeaderCaption"
        Me.labelLibraryHeaderCaption.Size = New System.Drawing.Size(182, 26)
        Me.labelLibraryHeaderCaption.TabIndex = 2
        Me.labelLibraryHeaderCaption.Text = "Library"
        Me.labelLibraryHeaderCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOptions
        '
        Me.btnOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Image = My.Resources.Resources.list_16a_gear
        Me.btnOptions.Location = New System.Drawing.Point(212, 0)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(26, 26)
        Me.btnOptions.TabIndex = 11
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'labelLibraryHeaderImage
        '
        Me.labelLibraryHeaderImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.labelLibraryHeaderImage.Image = My.Resources.Resources.alpha_24_books
        Me.labelLibraryHeaderImage.Location = New System.Drawing.Point(0, 0)
        Me.labelLibraryHeaderImage.Name = "labelLibraryHeaderImage"
        Me.labelLibraryHeaderImage.Size = New System.Drawing.Size(30, 26)
        Me.labelLibraryHeaderImage.TabIndex = 9
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReloadLibraryToolStripMenuItem, Me.ShowFilterBoxToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(164, 64)
        '
        'ReloadLibraryToolStripMenuItem
        '
        Me.ReloadLibraryToolStripMenuItem.Image = My.Resources.Resources.alpha_24_books_resync
        Me.ReloadLibraryToolStripMenuItem.Name = "ReloadLibraryToolStripMenuItem"
        Me.ReloadLibraryToolStripMenuItem.Size = New System.Drawing.Size(163, 30)
        Me.ReloadLibraryToolStripMenuItem.Text = "Reload Library"
        '
        'ShowFilterBoxToolStripMenuItem
        '
        Me.ShowFilterBoxToolStripMenuItem.Image = My.Resources.Resources.alpha_24_filter
        Me.ShowFilterBoxToolStripMenuItem.Name = "ShowFilterBoxToolStripMenuItem"
        Me.ShowFilterBoxToolStripMenuItem.Size = New System.Drawing.Size(163, 30)
        Me.ShowFilterBoxToolStripMenuItem.Text = "Show Filter Box"
        '
        'mylistCloud
        '
        Me.mylistCloud.AllowSingleClickChecking = True
        Me.mylistCloud.AltRowColor = System.Drawing.SystemColors.ControlLight
        Me.mylistCloud.Dock = System.Windows.Forms.DockStyle.Top
        Me.mylistCloud.FixHeightToContents = False
        Me.mylistCloud.ItemHeight = 16
        Me.mylistCloud.Items = Nothing
        Me.mylistCloud.Location = New System.Drawing.Point(0, 0)
        Me.mylistCloud.Name = "mylistCloud"
        Me.mylistCloud.Size = New System.Drawing.Size(212, 21)
        Me.mylistCloud.TabIndex = 2
        Me.mylistCloud.UseRoundBoxes = False
        '
        'blockAddExplainer
        '
        Me.blockAddExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockAddExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockAddExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockAddExplainer.Controls.Add(Me.Label1)
        Me.blockAddExplainer.Controls.Add(Me.Label2)
        Me.blockAddExplainer.Controls.Add(Me.CheckBox2)
        Me.blockAddExplainer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.blockAddExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockAddExplainer.Image = Nothing
        Me.blockAddExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockAddExplainer.Location = New System.Drawing.Point(0, 22)
        Me.blockAddExplainer.Name = "blockAddExplainer"
        Me.blockAddExplainer.Prompt = ""
        Me.blockAddExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockAddExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockAddExplainer.ScaleImage = False
        Me.blockAddExplainer.ShowImage = False
        Me.blockAddExplainer.Size = New System.Drawing.Size(238, 129)
        Me.blockAddExplainer.SubduedTitle = True
        Me.blockAddExplainer.TabIndex = 1
        Me.blockAddExplainer.Title = "Adding Traits"
        Me.blockAddExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockAddExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label1.Location = New System.Drawing.Point(9, 20)
        Me.Label1.MaximumSize = New System.Drawing.Size(220, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(220, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label1.Size = New System.Drawing.Size(220, 32)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Click the Add >>> button or double-click traits to add them to the character."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label2.Location = New System.Drawing.Point(9, 52)
        Me.Label2.MaximumSize = New System.Drawing.Size(220, 0)
        Me.Label2.MinimumSize = New System.Drawing.Size(220, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label2.Size = New System.Drawing.Size(220, 45)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "You may also drag-and-drop traits to the trait lists. Dropping a trait in the wro" & _
    "ng list will still add it to the correct list."
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(9, 100)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.CheckBox2.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "Hide this message"
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'blockLibraryExplainer
        '
        Me.blockLibraryExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockLibraryExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockLibraryExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockLibraryExplainer.Controls.Add(Me.Label3)
        Me.blockLibraryExplainer.Controls.Add(Me.MiserWarningLabel1)
        Me.blockLibraryExplainer.Controls.Add(Me.CheckBox1)
        Me.blockLibraryExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockLibraryExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockLibraryExplainer.Image = Nothing
        Me.blockLibraryExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockLibraryExplainer.Location = New System.Drawing.Point(0, 26)
        Me.blockLibraryExplainer.Name = "blockLibraryExplainer"
        Me.blockLibraryExplainer.Prompt = ""
        Me.blockLibraryExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockLibraryExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockLibraryExplainer.ScaleImage = False
        Me.blockLibraryExplainer.ShowImage = False
        Me.blockLibraryExplainer.Size = New System.Drawing.Size(238, 129)
        Me.blockLibraryExplainer.SubduedTitle = True
        Me.blockLibraryExplainer.TabIndex = 0
        Me.blockLibraryExplainer.Title = "Using the Library"
        Me.blockLibraryExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockLibraryExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label3.Location = New System.Drawing.Point(9, 20)
        Me.Label3.MaximumSize = New System.Drawing.Size(220, 0)
        Me.Label3.MinimumSize = New System.Drawing.Size(220, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label3.Size = New System.Drawing.Size(220, 32)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Your library contains all the traits, templates, and equipment available for your" & _
    " character."
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.Image = My.Resources.Resources.alpha_24_books
        Me.MiserWarningLabel1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(9, 55)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(220, 39)
        Me.MiserWarningLabel1.TabIndex = 7
        Me.MiserWarningLabel1.Text = "Change what's available for your character using Manage Your Library... from the " & _
    "File menu or the toolbar."
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(9, 100)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.CheckBox1.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Hide this message"
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'btnClearNoShowCats
        '
        Me.btnClearNoShowCats.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClearNoShowCats.FlatAppearance.BorderSize = 0
        Me.btnClearNoShowCats.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnClearNoShowCats.Image = My.Resources.Resources.alpha_16_delete
        Me.btnClearNoShowCats.Location = New System.Drawing.Point(212, 0)
        Me.btnClearNoShowCats.Name = "btnClearNoShowCats"
        Me.btnClearNoShowCats.Size = New System.Drawing.Size(26, 21)
        Me.btnClearNoShowCats.TabIndex = 5
        Me.btnClearNoShowCats.UseVisualStyleBackColor = True
        '
        'usrLibraryPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBackground)
        Me.Name = "usrLibraryPanel"
        Me.Size = New System.Drawing.Size(238, 417)
        Me.pnlBackground.ResumeLayout(False)
        Me.pnlBackground.PerformLayout()
        Me.menuLibraryRightClick.ResumeLayout(False)
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlNoShowCats.ResumeLayout(False)
        Me.panelLibraryButtons.ResumeLayout(False)
        Me.panelLibraryHeader.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.blockAddExplainer.ResumeLayout(False)
        Me.blockAddExplainer.PerformLayout()
        Me.blockLibraryExplainer.ResumeLayout(False)
        Me.blockLibraryExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackground As System.Windows.Forms.Panel
    Friend WithEvents panelLibraryHeader As System.Windows.Forms.Panel
    Friend WithEvents labelLibraryHeaderCaption As System.Windows.Forms.Label
    Friend WithEvents labelLibraryHeaderImage As System.Windows.Forms.Label
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents cmbCats As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTraits As System.Windows.Forms.ComboBox
    Friend WithEvents panelLibraryButtons As System.Windows.Forms.Panel
    Friend WithEvents btnAddTraits As System.Windows.Forms.Button
    Friend WithEvents blockLibraryExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents blockAddExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents MiserWarningLabel1 As GCA5.MiserWarningLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ReloadLibraryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents ShowFilterBoxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClearFilter As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbFilter As System.Windows.Forms.ComboBox
    Friend WithEvents pnlNoShowCats As System.Windows.Forms.Panel
    Friend WithEvents menuLibraryRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuExcludeCats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExcludeCatsFromAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mylistCloud As GCA5.MiserCheckedListbox
    Friend WithEvents btnClearNoShowCats As System.Windows.Forms.Button

End Class
