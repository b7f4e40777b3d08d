<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditItemsSimple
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditItemsSimple))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkShowAllFields = New System.Windows.Forms.CheckBox
        Me.btnAdvanced = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.tabsItems = New C1.Win.C1Command.C1DockingTab
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.usrEditArea = New GCA5.usrSimpleEditArea
        Me.Panel1.SuspendLayout()
        CType(Me.tabsItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabsItems.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.chkShowAllFields)
        Me.Panel1.Controls.Add(Me.btnAdvanced)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 617)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(619, 48)
        Me.Panel1.TabIndex = 36
        '
        'chkShowAllFields
        '
        Me.chkShowAllFields.AutoSize = True
        Me.chkShowAllFields.Location = New System.Drawing.Point(115, 17)
        Me.chkShowAllFields.Name = "chkShowAllFields"
        Me.chkShowAllFields.Size = New System.Drawing.Size(93, 17)
        Me.chkShowAllFields.TabIndex = 37
        Me.chkShowAllFields.Text = "Show all fields"
        Me.chkShowAllFields.UseVisualStyleBackColor = True
        '
        'btnAdvanced
        '
        Me.btnAdvanced.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdvanced.ImageIndex = 3
        Me.btnAdvanced.ImageList = Me.ImageList1
        Me.btnAdvanced.Location = New System.Drawing.Point(12, 13)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(97, 23)
        Me.btnAdvanced.TabIndex = 2
        Me.btnAdvanced.Text = "Advanced..."
        Me.btnAdvanced.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "Tick.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Stop-3.bmp")
        Me.ImageList1.Images.SetKeyName(2, "Tools.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Edit.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Plus.bmp")
        Me.ImageList1.Images.SetKeyName(5, "Minus.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Delete.bmp")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(510, 13)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(407, 13)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(97, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tabsItems
        '
        Me.tabsItems.Controls.Add(Me.C1DockingTabPage1)
        Me.tabsItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsItems.HotTrack = True
        Me.tabsItems.Location = New System.Drawing.Point(0, 0)
        Me.tabsItems.Name = "tabsItems"
        Me.tabsItems.ShowTabList = True
        Me.tabsItems.Size = New System.Drawing.Size(619, 617)
        Me.tabsItems.TabIndex = 1
        Me.tabsItems.TabStyle = C1.Win.C1Command.TabStyleEnum.VisualStyle
        Me.tabsItems.VisualStyle = C1.Win.C1Command.VisualStyle.VS2005
        Me.tabsItems.VisualStyleBase = C1.Win.C1Command.VisualStyle.VS2005
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.usrEditArea)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(617, 592)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Page1"
        '
        'usrEditArea
        '
        Me.usrEditArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usrEditArea.EditItem = Nothing
        Me.usrEditArea.Location = New System.Drawing.Point(0, 0)
        Me.usrEditArea.Name = "usrEditArea"
        Me.usrEditArea.ShowAllFields = False
        Me.usrEditArea.Size = New System.Drawing.Size(617, 592)
        Me.usrEditArea.TabIndex = 0
        '
        'frmEditItemsSimple
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(619, 665)
        Me.Controls.Add(Me.tabsItems)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(435, 250)
        Me.Name = "frmEditItemsSimple"
        Me.Text = "Edit Traits"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.tabsItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabsItems.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents tabsItems As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents usrEditArea As GCA5.usrSimpleEditArea
    Friend WithEvents chkShowAllFields As System.Windows.Forms.CheckBox
End Class
