<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.pnlWaiting = New System.Windows.Forms.Panel()
        Me.lblWait = New System.Windows.Forms.Label()
        Me.lblProgressBar = New System.Windows.Forms.Label()
        Me.progressBar = New System.Windows.Forms.ProgressBar()
        Me.pnlWaiting.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWaiting
        '
        Me.pnlWaiting.BackColor = System.Drawing.Color.MistyRose
        Me.pnlWaiting.Controls.Add(Me.lblWait)
        Me.pnlWaiting.Controls.Add(Me.lblProgressBar)
        Me.pnlWaiting.Controls.Add(Me.progressBar)
        Me.pnlWaiting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWaiting.ForeColor = System.Drawing.Color.Black
        Me.pnlWaiting.Location = New System.Drawing.Point(3, 3)
        Me.pnlWaiting.Name = "pnlWaiting"
        Me.pnlWaiting.Size = New System.Drawing.Size(278, 255)
        Me.pnlWaiting.TabIndex = 1
        '
        'lblWait
        '
        Me.lblWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWait.Location = New System.Drawing.Point(0, 0)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(278, 218)
        Me.lblWait.TabIndex = 1
        Me.lblWait.Text = "Please wait for the other process to complete...."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgressBar
        '
        Me.lblProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblProgressBar.Location = New System.Drawing.Point(0, 218)
        Me.lblProgressBar.Name = "lblProgressBar"
        Me.lblProgressBar.Size = New System.Drawing.Size(278, 15)
        Me.lblProgressBar.TabIndex = 7
        Me.lblProgressBar.Text = "Working...."
        '
        'progressBar
        '
        Me.progressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.progressBar.Location = New System.Drawing.Point(0, 233)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(278, 22)
        Me.progressBar.TabIndex = 6
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlWaiting)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PackageUpdaterElevated"
        Me.TopMost = True
        Me.pnlWaiting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlWaiting As System.Windows.Forms.Panel
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents lblProgressBar As System.Windows.Forms.Label
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar

End Class
