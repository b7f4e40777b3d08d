<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartyConsole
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
 Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PartyConsole))
        Me.pnlParty = New System.Windows.Forms.Panel()
        Me.flowConsole = New System.Windows.Forms.FlowLayoutPanel()
        Me.blockExplainer = New GCA5.MiserOptionsBlock()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MiserWarningLabel1 = New GCA5.MiserWarningLabel()
        Me.MiserWarningLabel2 = New GCA5.MiserWarningLabel()
        Me.chkExplainer = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.toolcomboPartyConsoleFlowDirection = New System.Windows.Forms.ToolStripComboBox()
        Me.toolbitPartyConsoleWrap = New System.Windows.Forms.ToolStripButton()
        Me.MiserWarningLabel3 = New GCA5.MiserWarningLabel()
        Me.pnlParty.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlParty
        '
        Me.pnlParty.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlParty.Controls.Add(Me.flowConsole)
        Me.pnlParty.Controls.Add(Me.blockExplainer)
        Me.pnlParty.Controls.Add(Me.ToolStrip1)
        Me.pnlParty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlParty.Location = New System.Drawing.Point(0, 0)
        Me.pnlParty.Name = "pnlParty"
        Me.pnlParty.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlParty.Size = New System.Drawing.Size(886, 656)
        Me.pnlParty.TabIndex = 1
        '
        'flowConsole
        '
        Me.flowConsole.AutoScroll = True
        Me.flowConsole.BackColor = System.Drawing.SystemColors.Window
        Me.flowConsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flowConsole.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flowConsole.Location = New System.Drawing.Point(3, 226)
        Me.flowConsole.Name = "flowConsole"
        Me.flowConsole.Size = New System.Drawing.Size(880, 427)
        Me.flowConsole.TabIndex = 0
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel3)
        Me.blockExplainer.Controls.Add(Me.Label1)
        Me.blockExplainer.Controls.Add(Me.Label3)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel1)
        Me.blockExplainer.Controls.Add(Me.MiserWarningLabel2)
        Me.blockExplainer.Controls.Add(Me.chkExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Image = Nothing
        Me.blockExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainer.Location = New System.Drawing.Point(3, 34)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.ScaleImage = False
        Me.blockExplainer.ShowImage = False
        Me.blockExplainer.Size = New System.Drawing.Size(880, 192)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 45
        Me.blockExplainer.Title = "Using the Console"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label1.Location = New System.Drawing.Point(9, 58)
        Me.Label1.MaximumSize = New System.Drawing.Size(862, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(862, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label1.Size = New System.Drawing.Size(862, 19)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "This console will display cards for all loaded characters. It can also display du" & _
    "plicate cards based on loaded characters."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label3.Location = New System.Drawing.Point(9, 77)
        Me.Label3.MaximumSize = New System.Drawing.Size(862, 0)
        Me.Label3.MinimumSize = New System.Drawing.Size(862, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label3.Size = New System.Drawing.Size(862, 19)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Only traits that have been tagged for inclusion on the GM Sheet will be show in t" & _
    "he trait lists here."
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.Image = Global.GCA5.My.Resources.Resources.alpha_16_die_one
        Me.MiserWarningLabel1.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(9, 99)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(862, 26)
        Me.MiserWarningLabel1.TabIndex = 7
        Me.MiserWarningLabel1.Text = resources.GetString("MiserWarningLabel1.Text")
        '
        'MiserWarningLabel2
        '
        Me.MiserWarningLabel2.Image = Global.GCA5.My.Resources.Resources.list_16a_gear
        Me.MiserWarningLabel2.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel2.Location = New System.Drawing.Point(9, 131)
        Me.MiserWarningLabel2.Name = "MiserWarningLabel2"
        Me.MiserWarningLabel2.ScaleImage = False
        Me.MiserWarningLabel2.Size = New System.Drawing.Size(862, 26)
        Me.MiserWarningLabel2.TabIndex = 9
        Me.MiserWarningLabel2.Text = resources.GetString("MiserWarningLabel2.Text")
        '
        'chkExplainer
        '
        Me.chkExplainer.AutoSize = True
        Me.chkExplainer.Location = New System.Drawing.Point(9, 163)
        Me.chkExplainer.Name = "chkExplainer"
        Me.chkExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkExplainer.TabIndex = 3
        Me.chkExplainer.Text = "Hide this message"
        Me.chkExplainer.UseVisualStyleBackColor = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.toolcomboPartyConsoleFlowDirection, Me.toolbitPartyConsoleWrap})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 3)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(880, 31)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(83, 28)
        Me.ToolStripLabel2.Text = "Flow Direction"
        '
        'toolcomboPartyConsoleFlowDirection
        '
        Me.toolcomboPartyConsoleFlowDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolcomboPartyConsoleFlowDirection.Items.AddRange(New Object() {"Left to Right", "Top Down"})
        Me.toolcomboPartyConsoleFlowDirection.Name = "toolcomboPartyConsoleFlowDirection"
        Me.toolcomboPartyConsoleFlowDirection.Size = New System.Drawing.Size(121, 31)
        Me.toolcomboPartyConsoleFlowDirection.ToolTipText = "Flow Direction"
        '
        'toolbitPartyConsoleWrap
        '
        Me.toolbitPartyConsoleWrap.Image = Global.GCA5.My.Resources.Resources.alpha_24_checkbox_ticked
        Me.toolbitPartyConsoleWrap.Name = "toolbitPartyConsoleWrap"
        Me.toolbitPartyConsoleWrap.Size = New System.Drawing.Size(114, 28)
        Me.toolbitPartyConsoleWrap.Text = "Wrap Contents"
        Me.toolbitPartyConsoleWrap.ToolTipText = "When Wrap Contents is active the character cards will wrap to the next row or col" & _
    "umn."
        '
        'MiserWarningLabel3
        '
        Me.MiserWarningLabel3.BackColor = System.Drawing.Color.MistyRose
        Me.MiserWarningLabel3.Image = CType(resources.GetObject("MiserWarningLabel3.Image"), System.Drawing.Image)
        Me.MiserWarningLabel3.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.MiserWarningLabel3.Location = New System.Drawing.Point(9, 23)
        Me.MiserWarningLabel3.Name = "MiserWarningLabel3"
        Me.MiserWarningLabel3.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserWarningLabel3.ScaleImage = False
        Me.MiserWarningLabel3.Size = New System.Drawing.Size(862, 32)
        Me.MiserWarningLabel3.TabIndex = 10
        Me.MiserWarningLabel3.Text = resources.GetString("MiserWarningLabel3.Text")
        '
        'PartyConsole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParty)
        Me.Name = "PartyConsole"
        Me.Size = New System.Drawing.Size(886, 656)
        Me.pnlParty.ResumeLayout(False)
        Me.pnlParty.PerformLayout()
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlParty As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents toolcomboPartyConsoleFlowDirection As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents toolbitPartyConsoleWrap As System.Windows.Forms.ToolStripButton
    Friend WithEvents flowConsole As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents blockExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MiserWarningLabel1 As GCA5.MiserWarningLabel
    Friend WithEvents MiserWarningLabel2 As GCA5.MiserWarningLabel
    Friend WithEvents MiserWarningLabel3 As GCA5.MiserWarningLabel

End Class
