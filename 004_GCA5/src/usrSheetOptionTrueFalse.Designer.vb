<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrSheetOptionTrueFalse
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
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.chkValue = New System.Windows.Forms.CheckBox()
        Me.radYes = New System.Windows.Forms.RadioButton()
        Me.radNo = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Location = New System.Drawing.Point(3, 6)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(173, 23)
        Me.lblPrompt.TabIndex = 0
        '
        'chkValue
        '
        Me.chkValue.AutoSize = True
        Me.chkValue.Location = New System.Drawing.Point(3, 5)
        Me.chkValue.Name = "chkValue"
        Me.chkValue.Size = New System.Drawing.Size(15, 14)
        Me.chkValue.TabIndex = 1
        '
        'radYes
        '
        Me.radYes.AutoSize = True
        Me.radYes.Location = New System.Drawing.Point(180, 4)
        Me.radYes.Name = "radYes"
        Me.radYes.Size = New System.Drawing.Size(104, 24)
        Me.radYes.TabIndex = 2
        Me.radYes.Text = "Yes"
        '
        'radNo
        '
        Me.radNo.AutoSize = True
        Me.radNo.Location = New System.Drawing.Point(290, 4)
        Me.radNo.Name = "radNo"
        Me.radNo.Size = New System.Drawing.Size(104, 24)
        Me.radNo.TabIndex = 3
        Me.radNo.Text = "No"
        '
        'usrSheetOptionTrueFalse
        '
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.chkValue)
        Me.Controls.Add(Me.radYes)
        Me.Controls.Add(Me.radNo)
        Me.Name = "usrSheetOptionTrueFalse"
        Me.Size = New System.Drawing.Size(400, 30)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents chkValue As System.Windows.Forms.CheckBox
    Friend WithEvents radYes As System.Windows.Forms.RadioButton
    Friend WithEvents radNo As System.Windows.Forms.RadioButton
End Class
