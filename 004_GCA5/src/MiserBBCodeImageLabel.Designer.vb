<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiserBBCodeImageLabel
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
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.lblLabel = New GCA5.MiserBBCodeLabel()
        Me.picImageRight = New System.Windows.Forms.PictureBox()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picImageRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picImage
        '
        Me.picImage.Image = My.Resources.Resources.alpha_24_warning
        Me.picImage.Location = New System.Drawing.Point(6, 11)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(24, 24)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picImage.TabIndex = 5
        Me.picImage.TabStop = False
        '
        'lblLabel
        '
        Me.lblLabel.DrawLineRules = False
        Me.lblLabel.DrawTextBounds = False
        Me.lblLabel.Location = New System.Drawing.Point(36, 22)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(150, 13)
        Me.lblLabel.TabIndex = 6
        Me.lblLabel.Text = "MiserBBCodeLabel1"
        '
        'picImageRight
        '
        Me.picImageRight.Image = My.Resources.Resources.alpha_24_warning
        Me.picImageRight.Location = New System.Drawing.Point(209, 11)
        Me.picImageRight.Name = "picImageRight"
        Me.picImageRight.Size = New System.Drawing.Size(24, 24)
        Me.picImageRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picImageRight.TabIndex = 7
        Me.picImageRight.TabStop = False
        '
        'MiserBBCodeImageLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.picImageRight)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.picImage)
        Me.Name = "MiserBBCodeImageLabel"
        Me.Size = New System.Drawing.Size(242, 80)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picImageRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblLabel As GCA5.MiserBBCodeLabel
    Friend WithEvents picImageRight As System.Windows.Forms.PictureBox

End Class
