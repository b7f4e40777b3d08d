<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BoxGeneralInfo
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
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.chkCharInPlay = New System.Windows.Forms.CheckBox()
        Me.dataCampaign = New System.Windows.Forms.TextBox()
        Me.lblCampaign = New System.Windows.Forms.Label()
        Me.lblTransform = New System.Windows.Forms.Label()
        Me.cmbTransforms = New System.Windows.Forms.ComboBox()
        Me.pnlMisc = New System.Windows.Forms.Panel()
        Me.Table1 = New System.Windows.Forms.TableLayoutPanel()
        Me.blockDodge = New GCA5.MiserOptionsBlock()
        Me.lblDodge = New System.Windows.Forms.Label()
        Me.blockSpeed = New GCA5.MiserOptionsBlock()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.blockTL = New GCA5.MiserOptionsBlock()
        Me.lblTL = New System.Windows.Forms.Label()
        Me.dataAppearance = New System.Windows.Forms.TextBox()
        Me.dataAge = New System.Windows.Forms.TextBox()
        Me.dataWeight = New System.Windows.Forms.TextBox()
        Me.dataHeight = New System.Windows.Forms.TextBox()
        Me.dataRace = New System.Windows.Forms.TextBox()
        Me.lblAppearance = New System.Windows.Forms.Label()
        Me.lblAge = New System.Windows.Forms.Label()
        Me.lblWeight = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.lblRace = New System.Windows.Forms.Label()
        Me.dataPlayer = New System.Windows.Forms.TextBox()
        Me.dataName = New System.Windows.Forms.TextBox()
        Me.lblPlayer = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.pnlDamage = New System.Windows.Forms.Panel()
        Me.Table2 = New System.Windows.Forms.TableLayoutPanel()
        Me.blockSwing = New GCA5.MiserOptionsBlock()
        Me.lblSwing = New System.Windows.Forms.Label()
        Me.blockThrust = New GCA5.MiserOptionsBlock()
        Me.lblThrust = New System.Windows.Forms.Label()
        Me.blockLift = New GCA5.MiserOptionsBlock()
        Me.lblLift = New System.Windows.Forms.Label()
        Me.chkMetric = New System.Windows.Forms.CheckBox()
        Me.pnlInfo.SuspendLayout()
        Me.pnlMisc.SuspendLayout()
        Me.Table1.SuspendLayout()
        Me.blockDodge.SuspendLayout()
        Me.blockSpeed.SuspendLayout()
        Me.blockTL.SuspendLayout()
        Me.pnlDamage.SuspendLayout()
        Me.Table2.SuspendLayout()
        Me.blockSwing.SuspendLayout()
        Me.blockThrust.SuspendLayout()
        Me.blockLift.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlInfo
        '
        Me.pnlInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInfo.Controls.Add(Me.chkMetric)
        Me.pnlInfo.Controls.Add(Me.chkCharInPlay)
        Me.pnlInfo.Controls.Add(Me.dataCampaign)
        Me.pnlInfo.Controls.Add(Me.lblCampaign)
        Me.pnlInfo.Controls.Add(Me.lblTransform)
        Me.pnlInfo.Controls.Add(Me.cmbTransforms)
        Me.pnlInfo.Controls.Add(Me.pnlMisc)
        Me.pnlInfo.Controls.Add(Me.dataAppearance)
        Me.pnlInfo.Controls.Add(Me.dataAge)
        Me.pnlInfo.Controls.Add(Me.dataWeight)
        Me.pnlInfo.Controls.Add(Me.dataHeight)
        Me.pnlInfo.Controls.Add(Me.dataRace)
        Me.pnlInfo.Controls.Add(Me.lblAppearance)
        Me.pnlInfo.Controls.Add(Me.lblAge)
        Me.pnlInfo.Controls.Add(Me.lblWeight)
        Me.pnlInfo.Controls.Add(Me.lblHeight)
        Me.pnlInfo.Controls.Add(Me.lblRace)
        Me.pnlInfo.Controls.Add(Me.dataPlayer)
        Me.pnlInfo.Controls.Add(Me.dataName)
        Me.pnlInfo.Controls.Add(Me.lblPlayer)
        Me.pnlInfo.Controls.Add(Me.lblName)
        Me.pnlInfo.Controls.Add(Me.pnlDamage)
        Me.pnlInfo.Location = New System.Drawing.Point(0, 25)
        Me.pnlInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(298, 403)
        Me.pnlInfo.TabIndex = 16
        '
        'chkCharInPlay
        '
        Me.chkCharInPlay.AutoSize = True
        Me.chkCharInPlay.Location = New System.Drawing.Point(80, 278)
        Me.chkCharInPlay.Name = "chkCharInPlay"
        Me.chkCharInPlay.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkCharInPlay.Size = New System.Drawing.Size(110, 17)
        Me.chkCharInPlay.TabIndex = 18
        Me.chkCharInPlay.Text = "Character In Play"
        Me.chkCharInPlay.UseVisualStyleBackColor = True
        '
        'dataCampaign
        '
        Me.dataCampaign.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataCampaign.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataCampaign.Location = New System.Drawing.Point(80, 51)
        Me.dataCampaign.Name = "dataCampaign"
        Me.dataCampaign.Size = New System.Drawing.Size(212, 20)
        Me.dataCampaign.TabIndex = 5
        Me.dataCampaign.Text = "Your Campaign Here"
        '
        'lblCampaign
        '
        Me.lblCampaign.AutoSize = True
        Me.lblCampaign.Location = New System.Drawing.Point(20, 53)
        Me.lblCampaign.Name = "lblCampaign"
        Me.lblCampaign.Size = New System.Drawing.Size(54, 13)
        Me.lblCampaign.TabIndex = 4
        Me.lblCampaign.Text = "Campaign"
        Me.lblCampaign.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTransform
        '
        Me.lblTransform.AutoSize = True
        Me.lblTransform.Location = New System.Drawing.Point(20, 106)
        Me.lblTransform.Name = "lblTransform"
        Me.lblTransform.Size = New System.Drawing.Size(54, 13)
        Me.lblTransform.TabIndex = 8
        Me.lblTransform.Text = "Transform"
        Me.lblTransform.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbTransforms
        '
        Me.cmbTransforms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTransforms.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransforms.FormattingEnabled = True
        Me.cmbTransforms.Location = New System.Drawing.Point(80, 103)
        Me.cmbTransforms.Name = "cmbTransforms"
        Me.cmbTransforms.Size = New System.Drawing.Size(212, 21)
        Me.cmbTransforms.TabIndex = 9
        '
        'pnlMisc
        '
        Me.pnlMisc.Controls.Add(Me.Table1)
        Me.pnlMisc.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlMisc.Location = New System.Drawing.Point(0, 301)
        Me.pnlMisc.Name = "pnlMisc"
        Me.pnlMisc.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlMisc.Size = New System.Drawing.Size(298, 51)
        Me.pnlMisc.TabIndex = 19
        '
        'Table1
        '
        Me.Table1.ColumnCount = 3
        Me.Table1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.Table1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.Table1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.Table1.Controls.Add(Me.blockDodge, 2, 0)
        Me.Table1.Controls.Add(Me.blockSpeed, 1, 0)
        Me.Table1.Controls.Add(Me.blockTL, 0, 0)
        Me.Table1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table1.Location = New System.Drawing.Point(3, 3)
        Me.Table1.Name = "Table1"
        Me.Table1.RowCount = 1
        Me.Table1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table1.Size = New System.Drawing.Size(292, 45)
        Me.Table1.TabIndex = 0
        '
        'blockDodge
        '
        Me.blockDodge.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockDodge.ContentBackColor = System.Drawing.Color.White
        Me.blockDodge.Controls.Add(Me.lblDodge)
        Me.blockDodge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blockDodge.Image = Nothing
        Me.blockDodge.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockDodge.Location = New System.Drawing.Point(197, 3)
        Me.blockDodge.Name = "blockDodge"
        Me.blockDodge.Prompt = ""
        Me.blockDodge.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockDodge.PromptForeColor = System.Drawing.Color.Black
        Me.blockDodge.ScaleImage = False
        Me.blockDodge.ShowImage = False
        Me.blockDodge.Size = New System.Drawing.Size(92, 39)
        Me.blockDodge.SubduedTitle = True
        Me.blockDodge.TabIndex = 2
        Me.blockDodge.Title = "Dodge"
        Me.blockDodge.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockDodge.TitleForeColor = System.Drawing.Color.Black
        '
        'lblDodge
        '
        Me.lblDodge.AutoSize = True
        Me.lblDodge.Location = New System.Drawing.Point(9, 20)
        Me.lblDodge.MaximumSize = New System.Drawing.Size(74, 0)
        Me.lblDodge.MinimumSize = New System.Drawing.Size(74, 0)
        Me.lblDodge.Name = "lblDodge"
        Me.lblDodge.Size = New System.Drawing.Size(74, 13)
        Me.lblDodge.TabIndex = 0
        Me.lblDodge.Text = "8"
        Me.lblDodge.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'blockSpeed
        '
        Me.blockSpeed.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockSpeed.ContentBackColor = System.Drawing.Color.White
        Me.blockSpeed.Controls.Add(Me.lblSpeed)
        Me.blockSpeed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blockSpeed.Image = Nothing
        Me.blockSpeed.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockSpeed.Location = New System.Drawing.Point(100, 3)
        Me.blockSpeed.Name = "blockSpeed"
        Me.blockSpeed.Prompt = ""
        Me.blockSpeed.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockSpeed.PromptForeColor = System.Drawing.Color.Black
        Me.blockSpeed.ScaleImage = False
        Me.blockSpeed.ShowImage = False
        Me.blockSpeed.Size = New System.Drawing.Size(91, 39)
        Me.blockSpeed.SubduedTitle = True
        Me.blockSpeed.TabIndex = 1
        Me.blockSpeed.Title = "Basic Speed"
        Me.blockSpeed.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockSpeed.TitleForeColor = System.Drawing.Color.Black
        '
        'lblSpeed
        '
        Me.lblSpeed.AutoSize = True
        Me.lblSpeed.Location = New System.Drawing.Point(9, 20)
        Me.lblSpeed.MaximumSize = New System.Drawing.Size(73, 0)
        Me.lblSpeed.MinimumSize = New System.Drawing.Size(73, 0)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(73, 13)
        Me.lblSpeed.TabIndex = 0
        Me.lblSpeed.Text = "5"
        Me.lblSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'blockTL
        '
        Me.blockTL.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockTL.ContentBackColor = System.Drawing.Color.White
        Me.blockTL.Controls.Add(Me.lblTL)
        Me.blockTL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blockTL.Image = Nothing
        Me.blockTL.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockTL.Location = New System.Drawing.Point(3, 3)
        Me.blockTL.Name = "blockTL"
        Me.blockTL.Prompt = ""
        Me.blockTL.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockTL.PromptForeColor = System.Drawing.Color.Black
        Me.blockTL.ScaleImage = False
        Me.blockTL.ShowImage = False
        Me.blockTL.Size = New System.Drawing.Size(91, 39)
        Me.blockTL.SubduedTitle = True
        Me.blockTL.TabIndex = 0
        Me.blockTL.Title = "TL"
        Me.blockTL.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockTL.TitleForeColor = System.Drawing.Color.Black
        '
        'lblTL
        '
        Me.lblTL.AutoSize = True
        Me.lblTL.Location = New System.Drawing.Point(9, 20)
        Me.lblTL.MaximumSize = New System.Drawing.Size(73, 0)
        Me.lblTL.MinimumSize = New System.Drawing.Size(73, 0)
        Me.lblTL.Name = "lblTL"
        Me.lblTL.Size = New System.Drawing.Size(73, 13)
        Me.lblTL.TabIndex = 0
        Me.lblTL.Text = "3"
        Me.lblTL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dataAppearance
        '
        Me.dataAppearance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataAppearance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataAppearance.Location = New System.Drawing.Point(80, 130)
        Me.dataAppearance.Multiline = True
        Me.dataAppearance.Name = "dataAppearance"
        Me.dataAppearance.Size = New System.Drawing.Size(212, 55)
        Me.dataAppearance.TabIndex = 11
        Me.dataAppearance.Text = "A short description of your character's appearance."
        '
        'dataAge
        '
        Me.dataAge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataAge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataAge.Location = New System.Drawing.Point(80, 243)
        Me.dataAge.Name = "dataAge"
        Me.dataAge.Size = New System.Drawing.Size(212, 20)
        Me.dataAge.TabIndex = 17
        Me.dataAge.Text = "Your Character's Age"
        '
        'dataWeight
        '
        Me.dataWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataWeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataWeight.Location = New System.Drawing.Point(80, 217)
        Me.dataWeight.Name = "dataWeight"
        Me.dataWeight.Size = New System.Drawing.Size(212, 20)
        Me.dataWeight.TabIndex = 15
        Me.dataWeight.Text = "Your Character's Weight"
        '
        'dataHeight
        '
        Me.dataHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataHeight.Location = New System.Drawing.Point(80, 191)
        Me.dataHeight.Name = "dataHeight"
        Me.dataHeight.Size = New System.Drawing.Size(212, 20)
        Me.dataHeight.TabIndex = 13
        Me.dataHeight.Text = "Your Character's Height"
        '
        'dataRace
        '
        Me.dataRace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataRace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataRace.Location = New System.Drawing.Point(80, 77)
        Me.dataRace.Name = "dataRace"
        Me.dataRace.Size = New System.Drawing.Size(212, 20)
        Me.dataRace.TabIndex = 7
        Me.dataRace.Text = "Your Character's Race Here"
        '
        'lblAppearance
        '
        Me.lblAppearance.AutoSize = True
        Me.lblAppearance.Location = New System.Drawing.Point(9, 132)
        Me.lblAppearance.Name = "lblAppearance"
        Me.lblAppearance.Size = New System.Drawing.Size(65, 13)
        Me.lblAppearance.TabIndex = 10
        Me.lblAppearance.Text = "Appearance"
        Me.lblAppearance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAge
        '
        Me.lblAge.AutoSize = True
        Me.lblAge.Location = New System.Drawing.Point(48, 245)
        Me.lblAge.Name = "lblAge"
        Me.lblAge.Size = New System.Drawing.Size(26, 13)
        Me.lblAge.TabIndex = 16
        Me.lblAge.Text = "Age"
        Me.lblAge.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeight
        '
        Me.lblWeight.AutoSize = True
        Me.lblWeight.Location = New System.Drawing.Point(33, 219)
        Me.lblWeight.Name = "lblWeight"
        Me.lblWeight.Size = New System.Drawing.Size(41, 13)
        Me.lblWeight.TabIndex = 14
        Me.lblWeight.Text = "Weight"
        Me.lblWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(36, 193)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblHeight.TabIndex = 12
        Me.lblHeight.Text = "Height"
        Me.lblHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRace
        '
        Me.lblRace.AutoSize = True
        Me.lblRace.Location = New System.Drawing.Point(41, 79)
        Me.lblRace.Name = "lblRace"
        Me.lblRace.Size = New System.Drawing.Size(33, 13)
        Me.lblRace.TabIndex = 6
        Me.lblRace.Text = "Race"
        Me.lblRace.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dataPlayer
        '
        Me.dataPlayer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataPlayer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataPlayer.Location = New System.Drawing.Point(80, 25)
        Me.dataPlayer.Name = "dataPlayer"
        Me.dataPlayer.Size = New System.Drawing.Size(212, 20)
        Me.dataPlayer.TabIndex = 3
        Me.dataPlayer.Text = "Your Name Here"
        '
        'dataName
        '
        Me.dataName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dataName.Location = New System.Drawing.Point(80, 0)
        Me.dataName.Name = "dataName"
        Me.dataName.Size = New System.Drawing.Size(212, 20)
        Me.dataName.TabIndex = 1
        Me.dataName.Text = "Your Character's Name Here"
        '
        'lblPlayer
        '
        Me.lblPlayer.AutoSize = True
        Me.lblPlayer.Location = New System.Drawing.Point(38, 27)
        Me.lblPlayer.Name = "lblPlayer"
        Me.lblPlayer.Size = New System.Drawing.Size(36, 13)
        Me.lblPlayer.TabIndex = 2
        Me.lblPlayer.Text = "Player"
        Me.lblPlayer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(39, 2)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlDamage
        '
        Me.pnlDamage.AutoSize = True
        Me.pnlDamage.Controls.Add(Me.Table2)
        Me.pnlDamage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDamage.Location = New System.Drawing.Point(0, 352)
        Me.pnlDamage.Name = "pnlDamage"
        Me.pnlDamage.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlDamage.Size = New System.Drawing.Size(298, 51)
        Me.pnlDamage.TabIndex = 20
        '
        'Table2
        '
        Me.Table2.AutoSize = True
        Me.Table2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Table2.ColumnCount = 3
        Me.Table2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.Table2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.Table2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.Table2.Controls.Add(Me.blockSwing, 2, 0)
        Me.Table2.Controls.Add(Me.blockThrust, 1, 0)
        Me.Table2.Controls.Add(Me.blockLift, 0, 0)
        Me.Table2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table2.Location = New System.Drawing.Point(3, 3)
        Me.Table2.Name = "Table2"
        Me.Table2.RowCount = 1
        Me.Table2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table2.Size = New System.Drawing.Size(292, 45)
        Me.Table2.TabIndex = 0
        '
        'blockSwing
        '
        Me.blockSwing.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockSwing.ContentBackColor = System.Drawing.Color.White
        Me.blockSwing.Controls.Add(Me.lblSwing)
        Me.blockSwing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blockSwing.Image = Nothing
        Me.blockSwing.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockSwing.Location = New System.Drawing.Point(197, 3)
        Me.blockSwing.Name = "blockSwing"
        Me.blockSwing.Prompt = ""
        Me.blockSwing.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockSwing.PromptForeColor = System.Drawing.Color.Black
        Me.blockSwing.ScaleImage = False
        Me.blockSwing.ShowImage = False
        Me.blockSwing.Size = New System.Drawing.Size(92, 39)
        Me.blockSwing.SubduedTitle = True
        Me.blockSwing.TabIndex = 1
        Me.blockSwing.Title = "Swing"
        Me.blockSwing.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockSwing.TitleForeColor = System.Drawing.Color.Black
        '
        'lblSwing
        '
        Me.lblSwing.AutoSize = True
        Me.lblSwing.Location = New System.Drawing.Point(9, 20)
        Me.lblSwing.MaximumSize = New System.Drawing.Size(74, 0)
        Me.lblSwing.MinimumSize = New System.Drawing.Size(74, 0)
        Me.lblSwing.Name = "lblSwing"
        Me.lblSwing.Size = New System.Drawing.Size(74, 13)
        Me.lblSwing.TabIndex = 0
        Me.lblSwing.Text = "2d+2"
        Me.lblSwing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'blockThrust
        '
        Me.blockThrust.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockThrust.ContentBackColor = System.Drawing.Color.White
        Me.blockThrust.Controls.Add(Me.lblThrust)
        Me.blockThrust.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blockThrust.Image = Nothing
        Me.blockThrust.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockThrust.Location = New System.Drawing.Point(100, 3)
        Me.blockThrust.Name = "blockThrust"
        Me.blockThrust.Prompt = ""
        Me.blockThrust.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockThrust.PromptForeColor = System.Drawing.Color.Black
        Me.blockThrust.ScaleImage = False
        Me.blockThrust.ShowImage = False
        Me.blockThrust.Size = New System.Drawing.Size(91, 39)
        Me.blockThrust.SubduedTitle = True
        Me.blockThrust.TabIndex = 0
        Me.blockThrust.Title = "Thrust"
        Me.blockThrust.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockThrust.TitleForeColor = System.Drawing.Color.Black
        '
        'lblThrust
        '
        Me.lblThrust.AutoSize = True
        Me.lblThrust.Location = New System.Drawing.Point(9, 20)
        Me.lblThrust.MaximumSize = New System.Drawing.Size(73, 0)
        Me.lblThrust.MinimumSize = New System.Drawing.Size(73, 0)
        Me.lblThrust.Name = "lblThrust"
        Me.lblThrust.Size = New System.Drawing.Size(73, 13)
        Me.lblThrust.TabIndex = 0
        Me.lblThrust.Text = "1d+1"
        Me.lblThrust.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'blockLift
        '
        Me.blockLift.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockLift.ContentBackColor = System.Drawing.Color.White
        Me.blockLift.Controls.Add(Me.lblLift)
        Me.blockLift.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blockLift.Image = Nothing
        Me.blockLift.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockLift.Location = New System.Drawing.Point(3, 3)
        Me.blockLift.Name = "blockLift"
        Me.blockLift.Prompt = ""
        Me.blockLift.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockLift.PromptForeColor = System.Drawing.Color.Black
        Me.blockLift.ScaleImage = False
        Me.blockLift.ShowImage = False
        Me.blockLift.Size = New System.Drawing.Size(91, 39)
        Me.blockLift.SubduedTitle = True
        Me.blockLift.TabIndex = 2
        Me.blockLift.Title = "Basic Lift"
        Me.blockLift.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockLift.TitleForeColor = System.Drawing.Color.Black
        '
        'lblLift
        '
        Me.lblLift.AutoSize = True
        Me.lblLift.Location = New System.Drawing.Point(9, 20)
        Me.lblLift.MaximumSize = New System.Drawing.Size(73, 0)
        Me.lblLift.MinimumSize = New System.Drawing.Size(73, 0)
        Me.lblLift.Name = "lblLift"
        Me.lblLift.Size = New System.Drawing.Size(73, 13)
        Me.lblLift.TabIndex = 0
        Me.lblLift.Text = "20 lbs"
        Me.lblLift.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkMetric
        '
        Me.chkMetric.AutoSize = True
        Me.chkMetric.Location = New System.Drawing.Point(200, 278)
        Me.chkMetric.Name = "chkMetric"
        Me.chkMetric.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkMetric.Size = New System.Drawing.Size(58, 17)
        Me.chkMetric.TabIndex = 19
        Me.chkMetric.Text = "Metric"
        Me.chkMetric.UseVisualStyleBackColor = True
        '
        'BoxGeneralInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlInfo)
        Me.Name = "BoxGeneralInfo"
        Me.Size = New System.Drawing.Size(300, 428)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfo.PerformLayout()
        Me.pnlMisc.ResumeLayout(False)
        Me.Table1.ResumeLayout(False)
        Me.blockDodge.ResumeLayout(False)
        Me.blockDodge.PerformLayout()
        Me.blockSpeed.ResumeLayout(False)
        Me.blockSpeed.PerformLayout()
        Me.blockTL.ResumeLayout(False)
        Me.blockTL.PerformLayout()
        Me.pnlDamage.ResumeLayout(False)
        Me.pnlDamage.PerformLayout()
        Me.Table2.ResumeLayout(False)
        Me.blockSwing.ResumeLayout(False)
        Me.blockSwing.PerformLayout()
        Me.blockThrust.ResumeLayout(False)
        Me.blockThrust.PerformLayout()
        Me.blockLift.ResumeLayout(False)
        Me.blockLift.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents dataAppearance As System.Windows.Forms.TextBox
    Friend WithEvents dataAge As System.Windows.Forms.TextBox
    Friend WithEvents dataWeight As System.Windows.Forms.TextBox
    Friend WithEvents dataHeight As System.Windows.Forms.TextBox
    Friend WithEvents dataRace As System.Windows.Forms.TextBox
    Friend WithEvents lblAppearance As System.Windows.Forms.Label
    Friend WithEvents lblAge As System.Windows.Forms.Label
    Friend WithEvents lblWeight As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents lblRace As System.Windows.Forms.Label
    Friend WithEvents dataPlayer As System.Windows.Forms.TextBox
    Friend WithEvents dataName As System.Windows.Forms.TextBox
    Friend WithEvents lblPlayer As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents pnlMisc As System.Windows.Forms.Panel
    Friend WithEvents Table1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents blockDodge As GCA5.MiserOptionsBlock
    Friend WithEvents lblDodge As System.Windows.Forms.Label
    Friend WithEvents blockSpeed As GCA5.MiserOptionsBlock
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents blockTL As GCA5.MiserOptionsBlock
    Friend WithEvents lblTL As System.Windows.Forms.Label
    Friend WithEvents pnlDamage As System.Windows.Forms.Panel
    Friend WithEvents Table2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents blockSwing As GCA5.MiserOptionsBlock
    Friend WithEvents lblSwing As System.Windows.Forms.Label
    Friend WithEvents blockThrust As GCA5.MiserOptionsBlock
    Friend WithEvents lblThrust As System.Windows.Forms.Label
    Friend WithEvents lblTransform As System.Windows.Forms.Label
    Friend WithEvents cmbTransforms As System.Windows.Forms.ComboBox
    Friend WithEvents dataCampaign As System.Windows.Forms.TextBox
    Friend WithEvents lblCampaign As System.Windows.Forms.Label
    Friend WithEvents chkCharInPlay As System.Windows.Forms.CheckBox
    Friend WithEvents blockLift As GCA5.MiserOptionsBlock
    Friend WithEvents lblLift As System.Windows.Forms.Label
    Friend WithEvents chkMetric As System.Windows.Forms.CheckBox

End Class
