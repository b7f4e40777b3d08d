<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrEditCombo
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrEditCombo))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlSysStuff = New System.Windows.Forms.Panel()
        Me.lstSysList = New System.Windows.Forms.ListBox()
        Me.lblSysItems = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.pnlCharStuff = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.lstCharList = New System.Windows.Forms.ListBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkTH = New System.Windows.Forms.CheckBox()
        Me.lblNotRecommended = New System.Windows.Forms.Label()
        Me.chkWM = New System.Windows.Forms.CheckBox()
        Me.chkTBAM = New System.Windows.Forms.CheckBox()
        Me.lblCharItems = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlNumber = New System.Windows.Forms.Panel()
        Me.lblItemsOK = New System.Windows.Forms.Label()
        Me.lblWantNumber = New System.Windows.Forms.Label()
        Me.lblHaveNumber = New System.Windows.Forms.Label()
        Me.pnlNameAndPoints = New System.Windows.Forms.Panel()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.usrIncDec = New GCA5.usrIncDecButtons()
        Me.txtPoints = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.blockExplainer = New GCA5.MiserOptionsBlock()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkHideExplainer = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlSysStuff.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlCharStuff.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlNumber.SuspendLayout()
        Me.pnlNameAndPoints.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.pnlNameAndPoints)
        Me.Panel1.Controls.Add(Me.blockExplainer)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(625, 370)
        Me.Panel1.TabIndex = 32
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 150)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlSysStuff)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlButtons)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlCharStuff)
        Me.SplitContainer1.Size = New System.Drawing.Size(625, 190)
        Me.SplitContainer1.SplitterDistance = 338
        Me.SplitContainer1.TabIndex = 58
        '
        'pnlSysStuff
        '
        Me.pnlSysStuff.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlSysStuff.Controls.Add(Me.lstSysList)
        Me.pnlSysStuff.Controls.Add(Me.lblSysItems)
        Me.pnlSysStuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSysStuff.Location = New System.Drawing.Point(0, 0)
        Me.pnlSysStuff.Name = "pnlSysStuff"
        Me.pnlSysStuff.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSysStuff.Size = New System.Drawing.Size(254, 190)
        Me.pnlSysStuff.TabIndex = 57
        '
        'lstSysList
        '
        Me.lstSysList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSysList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstSysList.FormattingEnabled = True
        Me.lstSysList.IntegralHeight = False
        Me.lstSysList.Location = New System.Drawing.Point(3, 20)
        Me.lstSysList.Name = "lstSysList"
        Me.lstSysList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSysList.Size = New System.Drawing.Size(248, 167)
        Me.lstSysList.TabIndex = 54
        '
        'lblSysItems
        '
        Me.lblSysItems.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblSysItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSysItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysItems.Location = New System.Drawing.Point(3, 3)
        Me.lblSysItems.Name = "lblSysItems"
        Me.lblSysItems.Size = New System.Drawing.Size(248, 17)
        Me.lblSysItems.TabIndex = 56
        Me.lblSysItems.Text = "Available Attacks"
        Me.lblSysItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.Controls.Add(Me.btnRemove)
        Me.pnlButtons.Controls.Add(Me.btnAdd)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtons.Location = New System.Drawing.Point(254, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(84, 190)
        Me.pnlButtons.TabIndex = 58
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(4, 48)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(77, 22)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "&Remove <<<"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(4, 20)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(77, 22)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "&Add >>>"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'pnlCharStuff
        '
        Me.pnlCharStuff.BackColor = System.Drawing.Color.Black
        Me.pnlCharStuff.Controls.Add(Me.Panel3)
        Me.pnlCharStuff.Controls.Add(Me.Panel4)
        Me.pnlCharStuff.Controls.Add(Me.lblCharItems)
        Me.pnlCharStuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCharStuff.Location = New System.Drawing.Point(0, 0)
        Me.pnlCharStuff.Name = "pnlCharStuff"
        Me.pnlCharStuff.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlCharStuff.Size = New System.Drawing.Size(283, 190)
        Me.pnlCharStuff.TabIndex = 58
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Window
        Me.Panel3.Controls.Add(Me.btnMoveDown)
        Me.Panel3.Controls.Add(Me.btnMoveUp)
        Me.Panel3.Controls.Add(Me.lstCharList)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 20)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(277, 58)
        Me.Panel3.TabIndex = 60
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.ImageKey = "triangle_down_16x16_pink.bmp"
        Me.btnMoveDown.ImageList = Me.ImageList1
        Me.btnMoveDown.Location = New System.Drawing.Point(252, 32)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(22, 23)
        Me.btnMoveDown.TabIndex = 59
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "triangle_up_16x16_pink.bmp")
        Me.ImageList1.Images.SetKeyName(1, "triangle_down_16x16_pink.bmp")
        Me.ImageList1.Images.SetKeyName(2, "Tick.bmp")
        Me.ImageList1.Images.SetKeyName(3, "list_16a_error.png")
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.ImageKey = "triangle_up_16x16_pink.bmp"
        Me.btnMoveUp.ImageList = Me.ImageList1
        Me.btnMoveUp.Location = New System.Drawing.Point(252, 3)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(22, 23)
        Me.btnMoveUp.TabIndex = 58
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'lstCharList
        '
        Me.lstCharList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCharList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstCharList.FormattingEnabled = True
        Me.lstCharList.IntegralHeight = False
        Me.lstCharList.Location = New System.Drawing.Point(3, 3)
        Me.lstCharList.Name = "lstCharList"
        Me.lstCharList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCharList.Size = New System.Drawing.Size(243, 49)
        Me.lstCharList.TabIndex = 55
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Window
        Me.Panel4.Controls.Add(Me.GroupBox1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel4.Location = New System.Drawing.Point(3, 78)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(277, 109)
        Me.Panel4.TabIndex = 61
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox1.Controls.Add(Me.chkTH)
        Me.GroupBox1.Controls.Add(Me.lblNotRecommended)
        Me.GroupBox1.Controls.Add(Me.chkWM)
        Me.GroupBox1.Controls.Add(Me.chkTBAM)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GroupBox1.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(271, 109)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Special Options"
        '
        'chkTH
        '
        Me.chkTH.AutoSize = True
        Me.chkTH.Location = New System.Drawing.Point(6, 65)
        Me.chkTH.Name = "chkTH"
        Me.chkTH.Size = New System.Drawing.Size(146, 17)
        Me.chkTH.TabIndex = 2
        Me.chkTH.Text = "Two-handed combination"
        Me.chkTH.UseVisualStyleBackColor = False
        '
        'lblNotRecommended
        '
        Me.lblNotRecommended.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotRecommended.Location = New System.Drawing.Point(23, 85)
        Me.lblNotRecommended.Name = "lblNotRecommended"
        Me.lblNotRecommended.Size = New System.Drawing.Size(245, 20)
        Me.lblNotRecommended.TabIndex = 1
        Me.lblNotRecommended.Text = "Not recommended."
        '
        'chkWM
        '
        Me.chkWM.AutoSize = True
        Me.chkWM.Location = New System.Drawing.Point(6, 42)
        Me.chkWM.Name = "chkWM"
        Me.chkWM.Size = New System.Drawing.Size(138, 17)
        Me.chkWM.TabIndex = 1
        Me.chkWM.Text = "Weapon Master applies"
        Me.chkWM.UseVisualStyleBackColor = True
        '
        'chkTBAM
        '
        Me.chkTBAM.AutoSize = True
        Me.chkTBAM.Location = New System.Drawing.Point(6, 19)
        Me.chkTBAM.Name = "chkTBAM"
        Me.chkTBAM.Size = New System.Drawing.Size(156, 17)
        Me.chkTBAM.TabIndex = 0
        Me.chkTBAM.Text = "Trained by a Master applies"
        Me.chkTBAM.UseVisualStyleBackColor = True
        '
        'lblCharItems
        '
        Me.lblCharItems.BackColor = System.Drawing.Color.Black
        Me.lblCharItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCharItems.ForeColor = System.Drawing.Color.White
        Me.lblCharItems.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCharItems.ImageIndex = 1
        Me.lblCharItems.Location = New System.Drawing.Point(3, 3)
        Me.lblCharItems.Name = "lblCharItems"
        Me.lblCharItems.Size = New System.Drawing.Size(277, 17)
        Me.lblCharItems.TabIndex = 57
        Me.lblCharItems.Text = "Included Attacks"
        Me.lblCharItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlNumber)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 340)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(625, 30)
        Me.Panel2.TabIndex = 61
        '
        'pnlNumber
        '
        Me.pnlNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNumber.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlNumber.BackColor = System.Drawing.SystemColors.Info
        Me.pnlNumber.Controls.Add(Me.lblItemsOK)
        Me.pnlNumber.Controls.Add(Me.lblWantNumber)
        Me.pnlNumber.Controls.Add(Me.lblHaveNumber)
        Me.pnlNumber.Location = New System.Drawing.Point(0, 6)
        Me.pnlNumber.Name = "pnlNumber"
        Me.pnlNumber.Size = New System.Drawing.Size(625, 20)
        Me.pnlNumber.TabIndex = 50
        '
        'lblItemsOK
        '
        Me.lblItemsOK.ImageIndex = 2
        Me.lblItemsOK.ImageList = Me.ImageList1
        Me.lblItemsOK.Location = New System.Drawing.Point(0, 1)
        Me.lblItemsOK.Name = "lblItemsOK"
        Me.lblItemsOK.Size = New System.Drawing.Size(24, 18)
        Me.lblItemsOK.TabIndex = 45
        '
        'lblWantNumber
        '
        Me.lblWantNumber.AutoSize = True
        Me.lblWantNumber.Location = New System.Drawing.Point(125, 3)
        Me.lblWantNumber.Name = "lblWantNumber"
        Me.lblWantNumber.Size = New System.Drawing.Size(88, 13)
        Me.lblWantNumber.TabIndex = 44
        Me.lblWantNumber.Text = "Want: at least 50"
        '
        'lblHaveNumber
        '
        Me.lblHaveNumber.AutoSize = True
        Me.lblHaveNumber.Location = New System.Drawing.Point(30, 3)
        Me.lblHaveNumber.Name = "lblHaveNumber"
        Me.lblHaveNumber.Size = New System.Drawing.Size(88, 13)
        Me.lblHaveNumber.TabIndex = 43
        Me.lblHaveNumber.Text = "Items: Have: 000"
        '
        'pnlNameAndPoints
        '
        Me.pnlNameAndPoints.Controls.Add(Me.txtLevel)
        Me.pnlNameAndPoints.Controls.Add(Me.Label3)
        Me.pnlNameAndPoints.Controls.Add(Me.usrIncDec)
        Me.pnlNameAndPoints.Controls.Add(Me.txtPoints)
        Me.pnlNameAndPoints.Controls.Add(Me.Label2)
        Me.pnlNameAndPoints.Controls.Add(Me.Label1)
        Me.pnlNameAndPoints.Controls.Add(Me.txtName)
        Me.pnlNameAndPoints.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNameAndPoints.Location = New System.Drawing.Point(0, 118)
        Me.pnlNameAndPoints.Name = "pnlNameAndPoints"
        Me.pnlNameAndPoints.Size = New System.Drawing.Size(625, 32)
        Me.pnlNameAndPoints.TabIndex = 0
        '
        'txtLevel
        '
        Me.txtLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLevel.Location = New System.Drawing.Point(393, 6)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.ReadOnly = True
        Me.txtLevel.Size = New System.Drawing.Size(69, 20)
        Me.txtLevel.TabIndex = 6
        Me.txtLevel.Text = "-99+-99+-99"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(339, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Level"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'usrIncDec
        '
        Me.usrIncDec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.usrIncDec.AutoSize = True
        Me.usrIncDec.ButtonDecrementEnabled = True
        Me.usrIncDec.ButtonDisplayOrder = GCA5.usrIncDecButtons.OrderButtons.DecInc
        Me.usrIncDec.ButtonIncrementEnabled = True
        Me.usrIncDec.Location = New System.Drawing.Point(571, 3)
        Me.usrIncDec.Name = "usrIncDec"
        Me.usrIncDec.Size = New System.Drawing.Size(51, 26)
        Me.usrIncDec.TabIndex = 4
        '
        'txtPoints
        '
        Me.txtPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPoints.Location = New System.Drawing.Point(522, 6)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.ReadOnly = True
        Me.txtPoints.Size = New System.Drawing.Size(43, 20)
        Me.txtPoints.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(468, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Points"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(62, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(271, 20)
        Me.txtName.TabIndex = 0
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label4)
        Me.blockExplainer.Controls.Add(Me.Label5)
        Me.blockExplainer.Controls.Add(Me.chkHideExplainer)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Location = New System.Drawing.Point(0, 0)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Size = New System.Drawing.Size(625, 118)
        Me.blockExplainer.TabIndex = 62
        Me.blockExplainer.Title = "Using This Dialog"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label4.Location = New System.Drawing.Point(9, 22)
        Me.Label4.MaximumSize = New System.Drawing.Size(607, 0)
        Me.Label4.MinimumSize = New System.Drawing.Size(607, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(607, 19)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Combinations are sequences of attacks. They are built here using Targeted Attacks" & _
            ". (See GURPS Martial Arts p. 80)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label5.Location = New System.Drawing.Point(9, 41)
        Me.Label5.MaximumSize = New System.Drawing.Size(607, 0)
        Me.Label5.MinimumSize = New System.Drawing.Size(607, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label5.Size = New System.Drawing.Size(607, 45)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'chkHideExplainer
        '
        Me.chkHideExplainer.AutoSize = True
        Me.chkHideExplainer.Location = New System.Drawing.Point(9, 89)
        Me.chkHideExplainer.Name = "chkHideExplainer"
        Me.chkHideExplainer.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.chkHideExplainer.Size = New System.Drawing.Size(118, 20)
        Me.chkHideExplainer.TabIndex = 3
        Me.chkHideExplainer.Text = "Hide this message"
        Me.chkHideExplainer.UseVisualStyleBackColor = False
        '
        'usrEditCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "usrEditCombo"
        Me.Size = New System.Drawing.Size(631, 376)
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlSysStuff.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlCharStuff.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.pnlNumber.ResumeLayout(False)
        Me.pnlNumber.PerformLayout()
        Me.pnlNameAndPoints.ResumeLayout(False)
        Me.pnlNameAndPoints.PerformLayout()
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlSysStuff As System.Windows.Forms.Panel
    Friend WithEvents lstSysList As System.Windows.Forms.ListBox
    Friend WithEvents lblSysItems As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents pnlCharStuff As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents lstCharList As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotRecommended As System.Windows.Forms.Label
    Friend WithEvents chkWM As System.Windows.Forms.CheckBox
    Friend WithEvents chkTBAM As System.Windows.Forms.CheckBox
    Friend WithEvents lblCharItems As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlNumber As System.Windows.Forms.Panel
    Friend WithEvents lblItemsOK As System.Windows.Forms.Label
    Friend WithEvents lblWantNumber As System.Windows.Forms.Label
    Friend WithEvents lblHaveNumber As System.Windows.Forms.Label
    Friend WithEvents pnlNameAndPoints As System.Windows.Forms.Panel
    Friend WithEvents usrIncDec As GCA5.usrIncDecButtons
    Friend WithEvents txtPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chkTH As System.Windows.Forms.CheckBox
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents blockExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkHideExplainer As System.Windows.Forms.CheckBox

End Class
