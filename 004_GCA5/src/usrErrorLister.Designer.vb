<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrErrorLister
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
        Me.pnlOuter = New System.Windows.Forms.Panel()
        Me.pnlInner = New System.Windows.Forms.Panel()
        Me.lstErrors = New System.Windows.Forms.ListBox()
        Me.pnlOuter.SuspendLayout()
        Me.pnlInner.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOuter
        '
        Me.pnlOuter.BackColor = System.Drawing.Color.Red
        Me.pnlOuter.Controls.Add(Me.pnlInner)
        Me.pnlOuter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOuter.Location = New System.Drawing.Point(0, 0)
        Me.pnlOuter.Name = "pnlOuter"
        Me.pnlOuter.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlOuter.Size = New System.Drawing.Size(261, 150)
        Me.pnlOuter.TabIndex = 0
        '
        'pnlInner
        '
        Me.pnlInner.BackColor = System.Drawing.Color.Yellow
        Me.pnlInner.Controls.Add(Me.lstErrors)
        Me.pnlInner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInner.Location = New System.Drawing.Point(3, 3)
        Me.pnlInner.Name = "pnlInner"
        Me.pnlInner.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlInner.Size = New System.Drawing.Size(255, 144)
        Me.pnlInner.TabIndex = 0
        '
        'lstErrors
        '
        Me.lstErrors.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstErrors.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstErrors.FormattingEnabled = True
        Me.lstErrors.IntegralHeight = False
        Me.lstErrors.Location = New System.Drawing.Point(3, 3)
        Me.lstErrors.Name = "lstErrors"
        Me.lstErrors.Size = New System.Drawing.Size(249, 138)
        Me.lstErrors.TabIndex = 1
        '
        'usrErrorLister
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlOuter)
        Me.Name = "usrErrorLister"
        Me.Size = New System.Drawing.Size(261, 150)
        Me.pnlOuter.ResumeLayout(False)
        Me.pnlInner.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlOuter As System.Windows.Forms.Panel
    Friend WithEvents pnlInner As System.Windows.Forms.Panel
    Friend WithEvents lstErrors As System.Windows.Forms.ListBox

End Class
