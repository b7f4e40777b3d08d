<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrSheetOptionColorNew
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
        Me.usrColorPicker = New GCA5.MiserColorSwatchBox()
        Me.lblPrompt = New GCA5.MiserAutoHeightLabel()
        Me.SuspendLayout()
        '
        'usrColorPicker
        '
        Me.usrColorPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.usrColorPicker.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.usrColorPicker.Color = System.Drawing.Color.Black
        Me.usrColorPicker.IsExpanded = False
        Me.usrColorPicker.Location = New System.Drawing.Point(228, 3)
        Me.usrColorPicker.Name = "usrColorPicker"
        Me.usrColorPicker.Size = New System.Drawing.Size(200, 20)
        Me.usrColorPicker.TabIndex = 0
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(3, 6)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(219, 13)
        Me.lblPrompt.TabIndex = 1
        Me.lblPrompt.Text = "Prompt"
        '
        'usrSheetOptionColorNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.usrColorPicker)
        Me.Name = "usrSheetOptionColorNew"
        Me.Size = New System.Drawing.Size(431, 26)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents usrColorPicker As GCA5.MiserColorSwatchBox
    Friend WithEvents lblPrompt As GCA5.MiserAutoHeightLabel

End Class
