<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrLogPanel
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
        Me.panelLog = New System.Windows.Forms.Panel
        Me.rtfLog = New System.Windows.Forms.RichTextBox
        Me.panelLogHeader = New System.Windows.Forms.Panel
        Me.btnLogCopy = New System.Windows.Forms.Button
        Me.btnLogClear = New System.Windows.Forms.Button
        Me.labelLogCaption = New System.Windows.Forms.Label
        Me.btnCloseLog = New System.Windows.Forms.Button
        Me.panelLog.SuspendLayout()
        Me.panelLogHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelLog
        '
        Me.panelLog.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panelLog.Controls.Add(Me.rtfLog)
        Me.panelLog.Controls.Add(Me.panelLogHeader)
        Me.panelLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelLog.Location = New System.Drawing.Point(0, 0)
        Me.panelLog.Name = "panelLog"
        Me.panelLog.Size = New System.Drawing.Size(724, 150)
        Me.panelLog.TabIndex = 4
        '
        'rtfLog
        '
        Me.rtfLog.BackColor = System.Drawing.SystemColors.Control
        Me.rtfLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfLog.Location = New System.Drawing.Point(0, 26)
        Me.rtfLog.Name = "rtfLog"
        Me.rtfLog.ReadOnly = True
        Me.rtfLog.Size = New System.Drawing.Size(724, 124)
        Me.rtfLog.TabIndex = 1
        Me.rtfLog.Text = "GCA5 Logging pane"
        '
        'panelLogHeader
        '
        Me.panelLogHeader.Controls.Add(Me.btnLogCopy)
        Me.panelLogHeader.Controls.Add(Me.btnCloseLog)
        Me.panelLogHeader.Controls.Add(Me.btnLogClear)
        Me.panelLogHeader.Controls.Add(Me.labelLogCaption)
        Me.panelLogHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelLogHeader.Location = New System.Drawing.Point(0, 0)
        Me.panelLogHeader.Name = "panelLogHeader"
        Me.panelLogHeader.Size = New System.Drawing.Size(724, 26)
        Me.panelLogHeader.TabIndex = 4
        '
        'btnLogCopy
        '
        Me.btnLogCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogCopy.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnLogCopy.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnLogCopy.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnLogCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogCopy.Location = New System.Drawing.Point(582, 1)
        Me.btnLogCopy.Name = "btnLogCopy"
        Me.btnLogCopy.Size = New System.Drawing.Size(55, 24)
        Me.btnLogCopy.TabIndex = 4
        Me.btnLogCopy.Text = "Copy"
        Me.btnLogCopy.UseVisualStyleBackColor = True
        '
        'btnLogClear
        '
        Me.btnLogClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogClear.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnLogClear.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnLogClear.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnLogClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogClear.Location = New System.Drawing.Point(643, 1)
        Me.btnLogClear.Name = "btnLogClear"
        Me.btnLogClear.Size = New System.Drawing.Size(55, 24)
        Me.btnLogClear.TabIndex = 3
        Me.btnLogClear.Text = "Clear"
        Me.btnLogClear.UseVisualStyleBackColor = True
        '
        'labelLogCaption
        '
        Me.labelLogCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelLogCaption.Location = New System.Drawing.Point(0, 0)
        Me.labelLogCaption.Name = "labelLogCaption"
        Me.labelLogCaption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.labelLogCaption.Size = New System.Drawing.Size(724, 26)
        Me.labelLogCaption.TabIndex = 0
        Me.labelLogCaption.Text = "Log"
        Me.labelLogCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCloseLog
        '
        Me.btnCloseLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseLog.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCloseLog.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCloseLog.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnCloseLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCloseLog.Location = New System.Drawing.Point(704, 1)
        Me.btnCloseLog.Name = "btnCloseLog"
        Me.btnCloseLog.Size = New System.Drawing.Size(18, 24)
        Me.btnCloseLog.TabIndex = 2
        Me.btnCloseLog.Text = "X"
        Me.btnCloseLog.UseVisualStyleBackColor = True
        '
        'usrLogPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panelLog)
        Me.Name = "usrLogPanel"
        Me.Size = New System.Drawing.Size(724, 150)
        Me.panelLog.ResumeLayout(False)
        Me.panelLogHeader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelLog As System.Windows.Forms.Panel
    Friend WithEvents rtfLog As System.Windows.Forms.RichTextBox
    Friend WithEvents panelLogHeader As System.Windows.Forms.Panel
    Friend WithEvents btnLogCopy As System.Windows.Forms.Button
    Friend WithEvents btnCloseLog As System.Windows.Forms.Button
    Friend WithEvents btnLogClear As System.Windows.Forms.Button
    Friend WithEvents labelLogCaption As System.Windows.Forms.Label

End Class
