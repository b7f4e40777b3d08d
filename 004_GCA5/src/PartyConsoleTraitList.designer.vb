<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleTraitList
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlSurface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.Controls.Add(Me.lstBox)
        Me.pnlSurface.Controls.Add(Me.pnlButtons)
        Me.pnlSurface.Controls.Add(Me.lblHeader)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSurface.Size = New System.Drawing.Size(184, 147)
        Me.pnlSurface.TabIndex = 1
        '
        'lstBox
        '
        Me.lstBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstBox.FormattingEnabled = True
        Me.lstBox.IntegralHeight = False
        Me.lstBox.Location = New System.Drawing.Point(3, 22)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(147, 122)
        Me.lstBox.TabIndex = 57
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Window
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtons.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlButtons.Location = New System.Drawing.Point(150, 22)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(31, 122)
        Me.pnlButtons.TabIndex = 59
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Location = New System.Drawing.Point(3, 3)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblHeader.Size = New System.Drawing.Size(39, 19)
        Me.lblHeader.TabIndex = 58
        Me.lblHeader.Text = "Label1"
        '
        'PartyConsoleTraitList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleTraitList"
        Me.Size = New System.Drawing.Size(184, 252)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel

End Class
