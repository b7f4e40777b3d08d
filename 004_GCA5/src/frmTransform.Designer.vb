<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransform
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTransform))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlContainer = New System.Windows.Forms.Panel
        Me.grpEditLoadOuts = New System.Windows.Forms.GroupBox
        Me.btnOptions = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.txtLoadOutName = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.flexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpActiveLoadOut = New System.Windows.Forms.GroupBox
        Me.txtPoints = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbLoadOuts = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.blockExplainer = New GCA5.MiserOptionsBlock()
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblNoNeed = New GCA5.MiserWarningLabel()
        Me.chkExplainer = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.FreezeFirstColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FreezeFirstTwoColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FreezeFirstThreeColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FreezeFirstFourColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        Me.pnlContainer.SuspendLayout()
        Me.grpEditLoadOuts.SuspendLayout()
        CType(Me.flexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpActiveLoadOut.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.pnlContainer)
        Me.Panel1.Controls.Add(Me.blockExplainer)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(560, 389)
        Me.Panel1.TabIndex = 7
        '
        'pnlContainer
        '
        Me.pnlContainer.Controls.Add(Me.grpEditLoadOuts)
        Me.pnlContainer.Controls.Add(Me.grpActiveLoadOut)
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainer.Location = New System.Drawing.Point(0, 199)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(560, 190)
        Me.pnlContainer.TabIndex = 4
        '
        'grpEditLoadOuts
        '
        Me.grpEditLoadOuts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpEditLoadOuts.Controls.Add(Me.btnOptions)
        Me.grpEditLoadOuts.Controls.Add(Me.btnDelete)
        Me.grpEditLoadOuts.Controls.Add(Me.btnCopy)
        Me.grpEditLoadOuts.Controls.Add(Me.btnRename)
        Me.grpEditLoadOuts.Controls.Add(Me.txtLoadOutName)
        Me.grpEditLoadOuts.Controls.Add(Me.btnAdd)
        Me.grpEditLoadOuts.Controls.Add(Me.flexGrid)
        Me.grpEditLoadOuts.Location = New System.Drawing.Point(3, 6)
        Me.grpEditLoadOuts.Name = "grpEditLoadOuts"
        Me.grpEditLoadOuts.Size = New System.Drawing.Size(554, 93)
        Me.grpEditLoadOuts.TabIndex = 2
        Me.grpEditLoadOuts.TabStop = False
        Me.grpEditLoadOuts.Text = "Transforms"
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.FlatAppearance.BorderSize = 0
        Me.btnOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOptions.Image = My.Resources.Resources.list_16a_gear
        Me.btnOptions.Location = New System.Drawing.Point(522, 18)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(26, 26)
        Me.btnOptions.TabIndex = 12
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Image = My.Resources.Resources.alpha_16_delete
        Me.btnDelete.Location = New System.Drawing.Point(168, 19)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Enabled = False
        Me.btnCopy.Image = My.Resources.Resources.alpha_16_copy
        Me.btnCopy.Location = New System.Drawing.Point(87, 19)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(75, 25)
        Me.btnCopy.TabIndex = 4
        Me.btnCopy.Text = "Copy"
        Me.btnCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnRename
        '
        Me.btnRename.Enabled = False
        Me.btnRename.Image = My.Resources.Resources.toolbit_16a_rename
        Me.btnRename.Location = New System.Drawing.Point(249, 19)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(75, 25)
        Me.btnRename.TabIndex = 3
        Me.btnRename.Text = "Rename"
        Me.btnRename.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'txtLoadOutName
        '
        Me.txtLoadOutName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLoadOutName.Enabled = False
        Me.txtLoadOutName.Location = New System.Drawing.Point(330, 22)
        Me.txtLoadOutName.Name = "txtLoadOutName"
        Me.txtLoadOutName.ReadOnly = True
        Me.txtLoadOutName.Size = New System.Drawing.Size(186, 20)
        Me.txtLoadOutName.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Image = My.Resources.Resources.Document_Add
        Me.btnAdd.Location = New System.Drawing.Point(6, 19)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 25)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Add"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'flexGrid
        '
        Me.flexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexGrid.AutoResize = True
        Me.flexGrid.ColumnInfo = "10,1,0,0,0,95,Columns:0{AllowEditing:False;Style:""DataType:System.String;TextAlign:" & _
            "LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flexGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.flexGrid.Location = New System.Drawing.Point(6, 50)
        Me.flexGrid.Name = "flexGrid"
        Me.flexGrid.Rows.DefaultSize = 19
        Me.flexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.flexGrid.Size = New System.Drawing.Size(542, 37)
        Me.flexGrid.StyleInfo = resources.GetString("flexGrid.StyleInfo")
        Me.flexGrid.TabIndex = 0
        Me.flexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
        '
        'grpActiveLoadOut
        '
        Me.grpActiveLoadOut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpActiveLoadOut.Controls.Add(Me.txtPoints)
        Me.grpActiveLoadOut.Controls.Add(Me.Label3)
        Me.grpActiveLoadOut.Controls.Add(Me.cmbLoadOuts)
        Me.grpActiveLoadOut.Controls.Add(Me.Label1)
        Me.grpActiveLoadOut.Location = New System.Drawing.Point(3, 105)
        Me.grpActiveLoadOut.Name = "grpActiveLoadOut"
        Me.grpActiveLoadOut.Size = New System.Drawing.Size(554, 82)
        Me.grpActiveLoadOut.TabIndex = 0
        Me.grpActiveLoadOut.TabStop = False
        Me.grpActiveLoadOut.Text = "Active Transform"
        '
        'txtPoints
        '
        Me.txtPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPoints.Location = New System.Drawing.Point(509, 52)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.ReadOnly = True
        Me.txtPoints.Size = New System.Drawing.Size(39, 20)
        Me.txtPoints.TabIndex = 4
        Me.txtPoints.Text = "0"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(431, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 14)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Points"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbLoadOuts
        '
        Me.cmbLoadOuts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLoadOuts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoadOuts.FormattingEnabled = True
        Me.cmbLoadOuts.Location = New System.Drawing.Point(6, 52)
        Me.cmbLoadOuts.Name = "cmbLoadOuts"
        Me.cmbLoadOuts.Size = New System.Drawing.Size(419, 21)
        Me.cmbLoadOuts.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 19)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(542, 27)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label4)
        Me.blockExplainer.Controls.Add(Me.Label5)
        Me.blockExplainer.Controls.Add(Me.Label6)
        Me.blockExplainer.Controls.Add(Me.lblNoNeed)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Location = New System.Drawing.Point(0, 0)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Size = New System.Drawing.Size(560, 199)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 44
        Me.blockExplainer.Title = "Using This Dialog"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label4.Location = New System.Drawing.Point(9, 20)
        Me.Label4.MaximumSize = New System.Drawing.Size(542, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(542, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(542, 45)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label5.Location = New System.Drawing.Point(9, 65)
        Me.Label5.MaximumSize = New System.Drawing.Size(542, 0)
        Me.Label5.MinimumSize = New System.Drawing.Size(542, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label5.Size = New System.Drawing.Size(542, 32)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label6.Location = New System.Drawing.Point(9, 97)
        Me.Label6.MaximumSize = New System.Drawing.Size(542, 0)
        Me.Label6.MinimumSize = New System.Drawing.Size(542, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label6.Size = New System.Drawing.Size(542, 32)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Click the Add button to add a new transform. Empty transform will be automatically" & _
            " removed when you close the window. Click within a transform's column to activate" & _
            " the other buttons."
        '
        'lblNoNeed
        '
        Me.lblNoNeed.BackColor = System.Drawing.Color.MistyRose
        Me.lblNoNeed.ForeColor = System.Drawing.Color.Black
        Me.lblNoNeed.Image = CType(resources.GetObject("lblNoNeed.Image"), System.Drawing.Image)
        Me.lblNoNeed.Location = New System.Drawing.Point(9, 132)
        Me.lblNoNeed.Name = "lblNoNeed"
        Me.lblNoNeed.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblNoNeed.ScaleImage = False
        Me.lblNoNeed.Size = New System.Drawing.Size(542, 32)
        Me.lblNoNeed.TabIndex = 6
        Me.lblNoNeed.Text = resources.GetString("lblNoNeed.Text")
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 170)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(497, 407)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(416, 407)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.FreezeFirstColumnToolStripMenuItem, Me.FreezeFirstTwoColumnsToolStripMenuItem, Me.FreezeFirstThreeColumnsToolStripMenuItem, Me.FreezeFirstFourColumnsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(217, 114)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem1.Text = "Freeze No Columns"
        '
        'FreezeFirstColumnToolStripMenuItem
        '
        Me.FreezeFirstColumnToolStripMenuItem.Name = "FreezeFirstColumnToolStripMenuItem"
        Me.FreezeFirstColumnToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.FreezeFirstColumnToolStripMenuItem.Text = "Freeze First Column"
        '
        'FreezeFirstTwoColumnsToolStripMenuItem
        '
        Me.FreezeFirstTwoColumnsToolStripMenuItem.Name = "FreezeFirstTwoColumnsToolStripMenuItem"
        Me.FreezeFirstTwoColumnsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.FreezeFirstTwoColumnsToolStripMenuItem.Text = "Freeze First Two Columns"
        '
        'FreezeFirstThreeColumnsToolStripMenuItem
        '
        Me.FreezeFirstThreeColumnsToolStripMenuItem.Name = "FreezeFirstThreeColumnsToolStripMenuItem"
        Me.FreezeFirstThreeColumnsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.FreezeFirstThreeColumnsToolStripMenuItem.Text = "Freeze First Three Columns"
        '
        'FreezeFirstFourColumnsToolStripMenuItem
        '
        Me.FreezeFirstFourColumnsToolStripMenuItem.Name = "FreezeFirstFourColumnsToolStripMenuItem"
        Me.FreezeFirstFourColumnsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.FreezeFirstFourColumnsToolStripMenuItem.Text = "Freeze First Four Columns"
        '
        'frmTransform
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 442)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTransform"
        Me.Text = "Transform Manager"
        Me.Panel1.ResumeLayout(False)
        Me.pnlContainer.ResumeLayout(False)
        Me.grpEditLoadOuts.ResumeLayout(False)
        Me.grpEditLoadOuts.PerformLayout()
        CType(Me.flexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpActiveLoadOut.ResumeLayout(False)
        Me.grpActiveLoadOut.PerformLayout()
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlContainer As System.Windows.Forms.Panel
    Friend WithEvents grpEditLoadOuts As System.Windows.Forms.GroupBox
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents txtLoadOutName As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents flexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpActiveLoadOut As System.Windows.Forms.GroupBox
    Friend WithEvents txtPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbLoadOuts As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents blockExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FreezeFirstColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FreezeFirstTwoColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FreezeFirstThreeColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FreezeFirstFourColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNoNeed As GCA5.MiserWarningLabel
End Class
