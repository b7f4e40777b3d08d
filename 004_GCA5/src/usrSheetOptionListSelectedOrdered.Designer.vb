<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrSheetOptionListSelectedOrdered
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrSheetOptionListSelectedOrdered))
        Me.pnlBackground = New System.Windows.Forms.Panel
        Me.splitLists = New System.Windows.Forms.SplitContainer
        Me.btnRemove = New System.Windows.Forms.Button
        Me.lstSystem = New System.Windows.Forms.ListBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lstUser = New System.Windows.Forms.ListBox
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.lblPrompt = New GCA5.MiserAutoHeightLabel
        Me.pnlBackground.SuspendLayout()
        CType(Me.splitLists, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitLists.Panel1.SuspendLayout()
        Me.splitLists.Panel2.SuspendLayout()
        Me.splitLists.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBackground
        '
        Me.pnlBackground.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBackground.Controls.Add(Me.splitLists)
        Me.pnlBackground.Controls.Add(Me.lblPrompt)
        Me.pnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New System.Drawing.Size(400, 221)
        Me.pnlBackground.TabIndex = 5
        '
        'splitLists
        '
        Me.splitLists.Dock = System.Windows.Forms.DockStyle.Top
        Me.splitLists.Location = New System.Drawing.Point(0, 26)
        Me.splitLists.Name = "splitLists"
        '
        'splitLists.Panel1
        '
        Me.splitLists.Panel1.Controls.Add(Me.btnRemove)
        Me.splitLists.Panel1.Controls.Add(Me.lstSystem)
        Me.splitLists.Panel1.Controls.Add(Me.btnAdd)
        '
        'splitLists.Panel2
        '
        Me.splitLists.Panel2.Controls.Add(Me.lstUser)
        Me.splitLists.Panel2.Controls.Add(Me.btnMoveUp)
        Me.splitLists.Panel2.Controls.Add(Me.btnMoveDown)
        Me.splitLists.Size = New System.Drawing.Size(400, 166)
        Me.splitLists.SplitterDistance = 205
        Me.splitLists.TabIndex = 31
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(125, 31)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(77, 22)
        Me.btnRemove.TabIndex = 31
        Me.btnRemove.Text = "&Remove <<<"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'lstSystem
        '
        Me.lstSystem.AllowDrop = True
        Me.lstSystem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstSystem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstSystem.FormattingEnabled = True
        Me.lstSystem.IntegralHeight = False
        Me.lstSystem.Location = New System.Drawing.Point(0, 3)
        Me.lstSystem.Name = "lstSystem"
        Me.lstSystem.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSystem.Size = New System.Drawing.Size(119, 160)
        Me.lstSystem.TabIndex = 29
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(125, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(77, 22)
        Me.btnAdd.TabIndex = 30
        Me.btnAdd.Text = "&Add >>>"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lstUser
        '
        Me.lstUser.AllowDrop = True
        Me.lstUser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstUser.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstUser.FormattingEnabled = True
        Me.lstUser.IntegralHeight = False
        Me.lstUser.Location = New System.Drawing.Point(3, 6)
        Me.lstUser.Name = "lstUser"
        Me.lstUser.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstUser.Size = New System.Drawing.Size(157, 157)
        Me.lstUser.TabIndex = 28
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.ImageKey = "triangle_up_16x16_pink.bmp"
        Me.btnMoveUp.ImageList = Me.ImageList1
        Me.btnMoveUp.Location = New System.Drawing.Point(166, 6)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(22, 23)
        Me.btnMoveUp.TabIndex = 26
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "triangle_up_16x16_pink.bmp")
        Me.ImageList1.Images.SetKeyName(1, "triangle_down_16x16_pink.bmp")
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.ImageKey = "triangle_down_16x16_pink.bmp"
        Me.btnMoveDown.ImageList = Me.ImageList1
        Me.btnMoveDown.Location = New System.Drawing.Point(166, 35)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(22, 23)
        Me.btnMoveDown.TabIndex = 27
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'lblPrompt
        '
        Me.lblPrompt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPrompt.Location = New System.Drawing.Point(0, 0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(400, 26)
        Me.lblPrompt.TabIndex = 29
        Me.lblPrompt.Text = "Select an option for the font that you want to use for this part of the character " & _
            "sheet that you have selected to use."
        '
        'usrSheetOptionListSelectedOrdered
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBackground)
        Me.Name = "usrSheetOptionListSelectedOrdered"
        Me.Size = New System.Drawing.Size(400, 221)
        Me.pnlBackground.ResumeLayout(False)
        Me.splitLists.Panel1.ResumeLayout(False)
        Me.splitLists.Panel2.ResumeLayout(False)
        CType(Me.splitLists, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitLists.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackground As System.Windows.Forms.Panel
    Friend WithEvents lstUser As System.Windows.Forms.ListBox
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblPrompt As MiserAutoHeightLabel
    Friend WithEvents lstSystem As System.Windows.Forms.ListBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents splitLists As System.Windows.Forms.SplitContainer

End Class
