<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrFilterBuilder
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
        Me.btnFilter = New System.Windows.Forms.Button()
        Me.btnFilterClear = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.chkFilter = New System.Windows.Forms.CheckBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pnlFilters = New System.Windows.Forms.Panel()
        Me.usrFilter = New GCA5.usrFilterLine()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.pnlButtons.SuspendLayout()
        Me.pnlFilters.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFilter
        '
        Me.btnFilter.Image = My.Resources.Resources.alpha_16_tick
        Me.btnFilter.Location = New System.Drawing.Point(481, 157)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(75, 33)
        Me.btnFilter.TabIndex = 4
        Me.btnFilter.Text = "Apply"
        Me.btnFilter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFilter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFilter.UseVisualStyleBackColor = True
        '
        'btnFilterClear
        '
        Me.btnFilterClear.Image = My.Resources.Resources.alpha_16_delete
        Me.btnFilterClear.Location = New System.Drawing.Point(129, 3)
        Me.btnFilterClear.Name = "btnFilterClear"
        Me.btnFilterClear.Size = New System.Drawing.Size(120, 25)
        Me.btnFilterClear.TabIndex = 5
        Me.btnFilterClear.Text = "Clear All"
        Me.btnFilterClear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFilterClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFilterClear.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = My.Resources.Resources.alpha_16_plus
        Me.btnAdd.Location = New System.Drawing.Point(3, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(120, 25)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Text = "Add Another"
        Me.btnAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'chkFilter
        '
        Me.chkFilter.AutoSize = True
        Me.chkFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkFilter.Location = New System.Drawing.Point(0, 0)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.chkFilter.Size = New System.Drawing.Size(559, 23)
        Me.chkFilter.TabIndex = 7
        Me.chkFilter.Text = "Filter displayed traits"
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnAdd)
        Me.pnlButtons.Controls.Add(Me.btnFilterClear)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButtons.Location = New System.Drawing.Point(0, 23)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(559, 32)
        Me.pnlButtons.TabIndex = 7
        '
        'pnlFilters
        '
        Me.pnlFilters.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlFilters.Controls.Add(Me.usrFilter)
        Me.pnlFilters.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilters.Location = New System.Drawing.Point(0, 55)
        Me.pnlFilters.Name = "pnlFilters"
        Me.pnlFilters.Size = New System.Drawing.Size(559, 50)
        Me.pnlFilters.TabIndex = 8
        '
        'usrFilter
        '
        Me.usrFilter.BackColor = System.Drawing.Color.MistyRose
        Me.usrFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.usrFilter.Location = New System.Drawing.Point(0, 0)
        Me.usrFilter.Name = "usrFilter"
        Me.usrFilter.ShowHeaders = True
        Me.usrFilter.Size = New System.Drawing.Size(559, 41)
        Me.usrFilter.TabIndex = 0
        Me.usrFilter.TagsRefCollection = Nothing
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox1.Location = New System.Drawing.Point(0, 105)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(559, 34)
        Me.TextBox1.TabIndex = 9
        '
        'usrFilterBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.pnlFilters)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.chkFilter)
        Me.Controls.Add(Me.btnFilter)
        Me.Name = "usrFilterBuilder"
        Me.Size = New System.Drawing.Size(559, 193)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlFilters.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents usrFilter As GCA5.usrFilterLine
    Friend WithEvents btnFilter As System.Windows.Forms.Button
    Friend WithEvents btnFilterClear As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlFilters As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

End Class
