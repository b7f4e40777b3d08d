<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrSheetOptionListArray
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
        Me.pnlBackground = New System.Windows.Forms.Panel()
        Me.CheckedList = New System.Windows.Forms.CheckedListBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.btnGeneralNone = New System.Windows.Forms.Button()
        Me.btnGeneralAll = New System.Windows.Forms.Button()
        Me.pnlBackground.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBackground
        '
        Me.pnlBackground.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBackground.Controls.Add(Me.btnGeneralNone)
        Me.pnlBackground.Controls.Add(Me.btnGeneralAll)
        Me.pnlBackground.Controls.Add(Me.CheckedList)
        Me.pnlBackground.Controls.Add(Me.lblPrompt)
        Me.pnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New System.Drawing.Size(400, 138)
        Me.pnlBackground.TabIndex = 2
        '
        'CheckedList
        '
        Me.CheckedList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckedList.CheckOnClick = True
        Me.CheckedList.FormattingEnabled = True
        Me.CheckedList.IntegralHeight = False
        Me.CheckedList.Location = New System.Drawing.Point(189, 8)
        Me.CheckedList.Name = "CheckedList"
        Me.CheckedList.Size = New System.Drawing.Size(208, 96)
        Me.CheckedList.TabIndex = 1
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(3, 8)
        Me.lblPrompt.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(180, 127)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Select an option for the font that you want to use for this part of the characte" & _
            "r sheet that you have selected to use."
        '
        'btnGeneralNone
        '
        Me.btnGeneralNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralNone.Image = My.Resources.Resources.alpha_16_checkbox_clear
        Me.btnGeneralNone.Location = New System.Drawing.Point(255, 110)
        Me.btnGeneralNone.Name = "btnGeneralNone"
        Me.btnGeneralNone.Size = New System.Drawing.Size(60, 23)
        Me.btnGeneralNone.TabIndex = 6
        Me.btnGeneralNone.Text = "None"
        Me.btnGeneralNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGeneralNone.UseVisualStyleBackColor = True
        '
        'btnGeneralAll
        '
        Me.btnGeneralAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralAll.Image = My.Resources.Resources.alpha_16_checkbox_ticked
        Me.btnGeneralAll.Location = New System.Drawing.Point(189, 110)
        Me.btnGeneralAll.Name = "btnGeneralAll"
        Me.btnGeneralAll.Size = New System.Drawing.Size(60, 23)
        Me.btnGeneralAll.TabIndex = 5
        Me.btnGeneralAll.Text = "All"
        Me.btnGeneralAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGeneralAll.UseVisualStyleBackColor = True
        '
        'usrSheetOptionListArray
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBackground)
        Me.Name = "usrSheetOptionListArray"
        Me.Size = New System.Drawing.Size(400, 138)
        Me.pnlBackground.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackground As System.Windows.Forms.Panel
    Friend WithEvents CheckedList As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents btnGeneralNone As System.Windows.Forms.Button
    Friend WithEvents btnGeneralAll As System.Windows.Forms.Button
End Class
