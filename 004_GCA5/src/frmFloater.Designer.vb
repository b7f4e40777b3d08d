<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFloater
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
        Me.EditTools = New GCA5.usrCharacterEditTools()
        Me.SuspendLayout()
        '
        'EditTools
        '
        Me.EditTools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditTools.Location = New System.Drawing.Point(0, 0)
        Me.EditTools.Name = "EditTools"
        Me.EditTools.TabIndex = 0
        '
        'frmFloater
        '
        Me.Controls.Add(Me.EditTools)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmFloater"
        Me.ShowInTaskbar = False
        Me.Text = "Selected Traits"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditTools As GCA5.usrCharacterEditTools
End Class
