<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWorking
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
        Me.lblWorking = New System.Windows.Forms.Label()
        Me.barProgress = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblWorking
        '
        Me.lblWorking.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWorking.Location = New System.Drawing.Point(8, 8)
        Me.lblWorking.Name = "lblWorking"
        Me.lblWorking.Size = New System.Drawing.Size(244, 42)
        Me.lblWorking.TabIndex = 0
        Me.lblWorking.Text = "Working, please wait..."
        Me.lblWorking.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'barProgress
        '
        Me.barProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barProgress.Location = New System.Drawing.Point(8, 50)
        Me.barProgress.Name = "barProgress"
        Me.barProgress.Size = New System.Drawing.Size(244, 12)
        Me.barProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.barProgress.TabIndex = 1
        '
        'frmWorking
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ClientSize = New System.Drawing.Size(260, 70)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblWorking)
        Me.Controls.Add(Me.barProgress)
        Me.Name = "frmWorking"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Working"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblWorking As System.Windows.Forms.Label
    Friend WithEvents barProgress As System.Windows.Forms.ProgressBar
End Class
