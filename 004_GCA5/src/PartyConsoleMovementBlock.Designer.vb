<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleMovementBlock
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
        Me.pnlSurface = New System.Windows.Forms.Panel
		Me.boxMove = New GCA5.BoxMoveInfo
		Me.pnlSurface.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlSurface
		'
		Me.pnlSurface.Controls.Add(Me.boxMove)
		Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
		Me.pnlSurface.Name = "pnlSurface"
		Me.pnlSurface.Size = New System.Drawing.Size(284, 129)
		Me.pnlSurface.TabIndex = 1
		'
		'boxMove
		'
		Me.boxMove.Character = Nothing
		Me.boxMove.Dock = System.Windows.Forms.DockStyle.Top
		Me.boxMove.Location = New System.Drawing.Point(0, 0)
		Me.boxMove.Name = "boxMove"
		Me.boxMove.ShadeAltLines = True
		Me.boxMove.Size = New System.Drawing.Size(284, 35)
		Me.boxMove.SubduedTitle = True
		Me.boxMove.TabIndex = 0
		Me.boxMove.Title = "Encumbrance & Move"
		'
		'PartyConsoleMovementBlock
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.pnlSurface)
		Me.Name = "PartyConsoleMovementBlock"
		Me.Size = New System.Drawing.Size(284, 150)
		Me.pnlSurface.ResumeLayout(False)
		Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents boxMove As GCA5.BoxMoveInfo

End Class
