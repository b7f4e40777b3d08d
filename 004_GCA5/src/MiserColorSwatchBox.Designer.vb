<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiserColorSwatchBox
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
        Me.btnCurrent = New System.Windows.Forms.Button()
        Me.pnlGrid = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCurrent
        '
        Me.btnCurrent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCurrent.Location = New System.Drawing.Point(0, 0)
        Me.btnCurrent.Name = "btnCurrent"
        Me.btnCurrent.Size = New System.Drawing.Size(200, 20)
        Me.btnCurrent.TabIndex = 0
        Me.btnCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlGrid
        '
        Me.pnlGrid.Location = New System.Drawing.Point(0, 22)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(200, 118)
        Me.pnlGrid.TabIndex = 1
        Me.pnlGrid.Visible = False
        '
        'btnMore
        '
        Me.btnMore.AutoSize = True
        Me.btnMore.Location = New System.Drawing.Point(91, 91)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(75, 24)
        Me.btnMore.TabIndex = 40
        Me.btnMore.Text = "More..."
        '
        'MiserColorSwatchBox
        '
        Me.Controls.Add(Me.btnCurrent)
        Me.Controls.Add(Me.pnlGrid)
        Me.Name = "MiserColorSwatchBox"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCurrent As System.Windows.Forms.Button
    Friend WithEvents pnlGrid As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnMore As System.Windows.Forms.Button
End Class
