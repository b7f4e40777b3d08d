<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrSheetOptionListFlag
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
        Me.pnlBackground = New Global.System.Windows.Forms.Panel()
        Me.CheckedList = New Global.System.Windows.Forms.CheckedListBox()
        Me.lblPrompt = New Global.System.Windows.Forms.Label()
        Me.btnGeneralNone = New Global.System.Windows.Forms.Button()
        Me.btnGeneralAll = New Global.System.Windows.Forms.Button()
        Me.pnlBackground.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBackground
        '
        Me.pnlBackground.BackColor = Global.System.Drawing.SystemColors.Window
        Me.pnlBackground.Controls.Add(Me.btnGeneralNone)
        Me.pnlBackground.Controls.Add(Me.btnGeneralAll)
        Me.pnlBackground.Controls.Add(Me.CheckedList)
        Me.pnlBackground.Controls.Add(Me.lblPrompt)
        Me.pnlBackground.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Location = New Global.System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New Global.System.Drawing.Size(400, 138)
        Me.pnlBackground.TabIndex = 1
        '
        'CheckedList
        '
        Me.CheckedList.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.CheckedList.CheckOnClick = True
        Me.CheckedList.FormattingEnabled = True
        Me.CheckedList.IntegralHeight = False
        Me.CheckedList.Location = New Global.System.Drawing.Point(189, 8)
        Me.CheckedList.Name = "CheckedList"
        Me.CheckedList.Size = New Global.System.Drawing.Size(208, 96)
        Me.CheckedList.TabIndex = 1
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType((((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Bottom) _
            Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New Global.System.Drawing.Point(3, 8)
        Me.lblPrompt.Margin = New Global.System.Windows.Forms.Padding(3)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New Global.System.Drawing.Size(180, 127)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Select an option for the font that you want to use for this part of the characte" & _
            "r sheet that you have selected to use."
        '
        'btnGeneralNone
        '
        Me.btnGeneralNone.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnGeneralNone.Image = My.Resources.Resources.alpha_16_checkbox_clear
        Me.btnGeneralNone.Location = New Global.System.Drawing.Point(255, 110)
        Me.btnGeneralNone.Name = "btnGeneralNone"
        Me.btnGeneralNone.Size = New Global.System.Drawing.Size(60, 23)
        Me.btnGeneralNone.TabIndex = 4
        Me.btnGeneralNone.Text = "None"
        Me.btnGeneralNone.TextImageRelation = Global.System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGeneralNone.UseVisualStyleBackColor = True
        '
        'btnGeneralAll
        '
        Me.btnGeneralAll.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnGeneralAll.Image = My.Resources.Resources.alpha_16_checkbox_ticked
        Me.btnGeneralAll.Location = New Global.System.Drawing.Point(189, 110)
        Me.btnGeneralAll.Name = "btnGeneralAll"
        Me.btnGeneralAll.Size = New Global.System.Drawing.Size(60, 23)
        Me.btnGeneralAll.TabIndex = 3
        Me.btnGeneralAll.Text = "All"
        Me.btnGeneralAll.TextImageRelation = Global.System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGeneralAll.UseVisualStyleBackColor = True
        '
        'usrSheetOptionListFlag
        '
        Me.AutoScaleDimensions = New Global.System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = Global.System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBackground)
        Me.Name = "usrSheetOptionListFlag"
        Me.Size = New Global.System.Drawing.Size(400, 138)
        Me.pnlBackground.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackground As System.Windows.Forms.Panel
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents CheckedList As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnGeneralNone As System.Windows.Forms.Button
    Friend WithEvents btnGeneralAll As System.Windows.Forms.Button

End Class
