<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsoleRollHistoryBlock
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PartyConsoleRollHistoryBlock))
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.pnlLine = New System.Windows.Forms.Panel()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlSurface.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSurface.Controls.Add(Me.pnlLine)
        Me.pnlSurface.Controls.Add(Me.lstBox)
        Me.pnlSurface.Controls.Add(Me.pnlButtons)
        Me.pnlSurface.Controls.Add(Me.lblHeader)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSurface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSurface.Size = New System.Drawing.Size(187, 135)
        Me.pnlSurface.TabIndex = 5
        '
        'pnlLine
        '
        Me.pnlLine.BackColor = System.Drawing.SystemColors.HotTrack
        Me.pnlLine.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLine.Location = New System.Drawing.Point(3, 102)
        Me.pnlLine.Name = "pnlLine"
        Me.pnlLine.Size = New System.Drawing.Size(181, 1)
        Me.pnlLine.TabIndex = 4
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
        Me.lstBox.Size = New System.Drawing.Size(181, 81)
        Me.lstBox.TabIndex = 1
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Window
        Me.pnlButtons.Controls.Add(Me.btnDelete)
        Me.pnlButtons.Controls.Add(Me.btnClear)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlButtons.Location = New System.Drawing.Point(3, 103)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(181, 29)
        Me.pnlButtons.TabIndex = 2
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(103, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 37
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Image = My.Resources.Resources.alpha_16_document_new
        Me.btnClear.Location = New System.Drawing.Point(3, 3)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 36
        Me.btnClear.Text = "Reset"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Location = New System.Drawing.Point(3, 3)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblHeader.Size = New System.Drawing.Size(39, 19)
        Me.lblHeader.TabIndex = 6
        Me.lblHeader.Text = "Label1"
        '
        'PartyConsoleRollHistoryBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "PartyConsoleRollHistoryBlock"
        Me.Size = New System.Drawing.Size(187, 153)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlSurface.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents lblHeader As System.Windows.Forms.Label

End Class
