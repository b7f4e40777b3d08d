<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrSheetOptionCaptionBBcode
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim sf1 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Me.pnlBackground = New System.Windows.Forms.Panel()
        Me.lblPrompt = New GCA5.MiserBBCodeLabel()
        Me.pnlBackground.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBackground
        '
        Me.pnlBackground.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBackground.Controls.Add(Me.lblPrompt)
        Me.pnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New System.Drawing.Size(400, 108)
        Me.pnlBackground.TabIndex = 5
        '
        'lblPrompt
        '
        Me.lblPrompt.AccessibleName = "This is some random text that I'm using for testing."
        Me.lblPrompt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPrompt.DrawLineRules = False
        Me.lblPrompt.DrawTextBounds = False
        Me.lblPrompt.Location = New System.Drawing.Point(0, 0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.ParagraphExtraSpace = 0
        Me.lblPrompt.ParagraphSpacingFactor = 1.5!
        Me.lblPrompt.Size = New System.Drawing.Size(400, 29)
        sf1.Alignment = System.Drawing.StringAlignment.Near
        sf1.FormatFlags = CType(((System.Drawing.StringFormatFlags.FitBlackBox Or System.Drawing.StringFormatFlags.MeasureTrailingSpaces) _
                    Or System.Drawing.StringFormatFlags.NoClip), System.Drawing.StringFormatFlags)
        sf1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        sf1.LineAlignment = System.Drawing.StringAlignment.Near
        sf1.Trimming = System.Drawing.StringTrimming.None
        Me.lblPrompt.StringFormat = sf1
        Me.lblPrompt.TabIndex = 2
        Me.lblPrompt.TabSpacing = 15
        Me.lblPrompt.Text = "This is some random text that I'm using for testing."
        '
        'usrSheetOptionCaptionBBcode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBackground)
        Me.Name = "usrSheetOptionCaptionBBcode"
        Me.Size = New System.Drawing.Size(400, 108)
        Me.pnlBackground.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackground As System.Windows.Forms.Panel
    Friend WithEvents lblPrompt As GCA5.MiserBBCodeLabel

End Class
