<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxNewbieInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BoxNewbieInfo))
        Me.pnlSurface = New System.Windows.Forms.Panel()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.optBlock = New GCA5.MiserOptionsBlock()
        Me.MiserWarningLabel1 = New GCA5.MiserWarningLabel()
        Me.MiserOptionsBlock2 = New GCA5.MiserOptionsBlock()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.MiserOptionsBlock1 = New GCA5.MiserOptionsBlock()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.MiserOptionsBlock3 = New GCA5.MiserOptionsBlock()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MiserOptionsBlock4 = New GCA5.MiserOptionsBlock()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlSurface.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.optBlock.SuspendLayout()
        Me.MiserOptionsBlock2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.MiserOptionsBlock1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.MiserOptionsBlock3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.MiserOptionsBlock4.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSurface
        '
        Me.pnlSurface.BackColor = System.Drawing.Color.Yellow
        Me.pnlSurface.Controls.Add(Me.pnlInfo)
        Me.pnlSurface.Controls.Add(Me.pnlTop)
        Me.pnlSurface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSurface.Location = New System.Drawing.Point(0, 0)
        Me.pnlSurface.Name = "pnlSurface"
        Me.pnlSurface.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSurface.Size = New System.Drawing.Size(317, 732)
        Me.pnlSurface.TabIndex = 3
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.Color.LemonChiffon
        Me.pnlInfo.Controls.Add(Me.optBlock)
        Me.pnlInfo.Controls.Add(Me.pnlBottom)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInfo.Location = New System.Drawing.Point(5, 30)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(307, 697)
        Me.pnlInfo.TabIndex = 11
        '
        'optBlock
        '
        Me.optBlock.BackColor = System.Drawing.Color.White
        Me.optBlock.BoxColor = System.Drawing.Color.Gainsboro
        Me.optBlock.ContentBackColor = System.Drawing.Color.White
        Me.optBlock.Controls.Add(Me.MiserWarningLabel1)
        Me.optBlock.Controls.Add(Me.MiserOptionsBlock2)
        Me.optBlock.Controls.Add(Me.MiserOptionsBlock1)
        Me.optBlock.Controls.Add(Me.MiserOptionsBlock3)
        Me.optBlock.Controls.Add(Me.MiserOptionsBlock4)
        Me.optBlock.Dock = System.Windows.Forms.DockStyle.Top
        Me.optBlock.Location = New System.Drawing.Point(0, 0)
        Me.optBlock.Name = "optBlock"
        Me.optBlock.Prompt = "Welcome to the new GURPS Character Assistant!"
        Me.optBlock.PromptBackColor = System.Drawing.Color.Honeydew
        Me.optBlock.PromptForeColor = System.Drawing.Color.Black
        Me.optBlock.Size = New System.Drawing.Size(307, 571)
        Me.optBlock.SubduedTitle = False
        Me.optBlock.TabIndex = 15
        Me.optBlock.Title = ""
        Me.optBlock.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.optBlock.TitleForeColor = System.Drawing.Color.Black
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.Image = My.Resources.Resources.alpha_24_information
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(9, 49)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.Padding = New System.Windows.Forms.Padding(3)
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(289, 45)
        Me.MiserWarningLabel1.TabIndex = 17
        Me.MiserWarningLabel1.Text = "This is the new Unified View. You can only interact with the various boxes found " & _
    "here when you are working on a character."
        '
        'MiserOptionsBlock2
        '
        Me.MiserOptionsBlock2.BoxColor = System.Drawing.Color.LightGreen
        Me.MiserOptionsBlock2.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock2.Controls.Add(Me.Panel1)
        Me.MiserOptionsBlock2.Location = New System.Drawing.Point(9, 100)
        Me.MiserOptionsBlock2.Name = "MiserOptionsBlock2"
        Me.MiserOptionsBlock2.Prompt = "To start a new character with the default library:"
        Me.MiserOptionsBlock2.PromptBackColor = System.Drawing.Color.Honeydew
        Me.MiserOptionsBlock2.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock2.Size = New System.Drawing.Size(289, 92)
        Me.MiserOptionsBlock2.SubduedTitle = True
        Me.MiserOptionsBlock2.TabIndex = 9
        Me.MiserOptionsBlock2.Title = ""
        Me.MiserOptionsBlock2.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock2.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel27)
        Me.Panel1.Controls.Add(Me.Panel29)
        Me.Panel1.Controls.Add(Me.Panel31)
        Me.Panel1.Location = New System.Drawing.Point(9, 35)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(271, 48)
        Me.Panel1.TabIndex = 17
        '
        'Panel27
        '
        Me.Panel27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel27.Controls.Add(Me.Panel28)
        Me.Panel27.Controls.Add(Me.Label54)
        Me.Panel27.Location = New System.Drawing.Point(181, 3)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(84, 42)
        Me.Panel27.TabIndex = 11
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.Label53)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 16)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(82, 25)
        Me.Panel28.TabIndex = 7
        '
        'Label53
        '
        Me.Label53.Image = My.Resources.Resources.alpha_24_new
        Me.Label53.Location = New System.Drawing.Point(25, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(26, 25)
        Me.Label53.TabIndex = 6
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.SystemColors.Control
        Me.Label54.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label54.Location = New System.Drawing.Point(0, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(82, 16)
        Me.Label54.TabIndex = 6
        Me.Label54.Text = "toolbar"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel29
        '
        Me.Panel29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel29.Controls.Add(Me.Panel30)
        Me.Panel29.Controls.Add(Me.Label58)
        Me.Panel29.Location = New System.Drawing.Point(91, 3)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(84, 42)
        Me.Panel29.TabIndex = 9
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.Label55)
        Me.Panel30.Controls.Add(Me.Label56)
        Me.Panel30.Controls.Add(Me.Label57)
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel30.Location = New System.Drawing.Point(0, 16)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(82, 25)
        Me.Panel30.TabIndex = 7
        '
        'Label55
        '
        Me.Label55.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label55.Location = New System.Drawing.Point(43, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(34, 25)
        Me.Label55.TabIndex = 4
        Me.Label55.Text = "New"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label56
        '
        Me.Label56.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label56.Image = My.Resources.Resources.alpha_12_indicate_right_gray
        Me.Label56.Location = New System.Drawing.Point(33, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(10, 25)
        Me.Label56.TabIndex = 5
        '
        'Label57
        '
        Me.Label57.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label57.Location = New System.Drawing.Point(0, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(33, 25)
        Me.Label57.TabIndex = 3
        Me.Label57.Text = "File"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.SystemColors.Control
        Me.Label58.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label58.Location = New System.Drawing.Point(0, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(82, 16)
        Me.Label58.TabIndex = 6
        Me.Label58.Text = "menu"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel31
        '
        Me.Panel31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel31.Controls.Add(Me.Label59)
        Me.Panel31.Controls.Add(Me.Label60)
        Me.Panel31.Location = New System.Drawing.Point(3, 3)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(82, 42)
        Me.Panel31.TabIndex = 8
        '
        'Label59
        '
        Me.Label59.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label59.Location = New System.Drawing.Point(0, 16)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(80, 25)
        Me.Label59.TabIndex = 3
        Me.Label59.Text = "CTRL+N"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.SystemColors.Control
        Me.Label60.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label60.Location = New System.Drawing.Point(0, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(80, 16)
        Me.Label60.TabIndex = 7
        Me.Label60.Text = "keyboard"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MiserOptionsBlock1
        '
        Me.MiserOptionsBlock1.BoxColor = System.Drawing.Color.LightGreen
        Me.MiserOptionsBlock1.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock1.Controls.Add(Me.Panel2)
        Me.MiserOptionsBlock1.Location = New System.Drawing.Point(9, 198)
        Me.MiserOptionsBlock1.Name = "MiserOptionsBlock1"
        Me.MiserOptionsBlock1.Prompt = "To start a new character with a different library, or to create a library first:"
        Me.MiserOptionsBlock1.PromptBackColor = System.Drawing.Color.Honeydew
        Me.MiserOptionsBlock1.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock1.Size = New System.Drawing.Size(289, 104)
        Me.MiserOptionsBlock1.SubduedTitle = True
        Me.MiserOptionsBlock1.TabIndex = 11
        Me.MiserOptionsBlock1.Title = ""
        Me.MiserOptionsBlock1.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock1.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel24)
        Me.Panel2.Controls.Add(Me.Panel26)
        Me.Panel2.Location = New System.Drawing.Point(9, 47)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(271, 48)
        Me.Panel2.TabIndex = 17
        '
        'Panel24
        '
        Me.Panel24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel24.Controls.Add(Me.Panel25)
        Me.Panel24.Controls.Add(Me.Label44)
        Me.Panel24.Location = New System.Drawing.Point(181, 3)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(84, 42)
        Me.Panel24.TabIndex = 14
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.Label10)
        Me.Panel25.Controls.Add(Me.Label11)
        Me.Panel25.Controls.Add(Me.Label43)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 16)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(82, 25)
        Me.Panel25.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10.Image = My.Resources.Resources.alpha_24_document_new
        Me.Label10.Location = New System.Drawing.Point(52, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(26, 25)
        Me.Label10.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11.Image = My.Resources.Resources.alpha_12_indicate_right_gray
        Me.Label11.Location = New System.Drawing.Point(26, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 25)
        Me.Label11.TabIndex = 7
        '
        'Label43
        '
        Me.Label43.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label43.Image = My.Resources.Resources.alpha_24_new
        Me.Label43.Location = New System.Drawing.Point(0, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(26, 25)
        Me.Label43.TabIndex = 6
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label44.Location = New System.Drawing.Point(0, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(82, 16)
        Me.Label44.TabIndex = 6
        Me.Label44.Text = "toolbar"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel26
        '
        Me.Panel26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel26.Controls.Add(Me.Panel32)
        Me.Panel26.Controls.Add(Me.Label52)
        Me.Panel26.Location = New System.Drawing.Point(3, 3)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(172, 42)
        Me.Panel26.TabIndex = 13
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.Label49)
        Me.Panel32.Controls.Add(Me.Label50)
        Me.Panel32.Controls.Add(Me.Label51)
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel32.Location = New System.Drawing.Point(0, 16)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(170, 25)
        Me.Panel32.TabIndex = 7
        '
        'Label49
        '
        Me.Label49.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label49.Location = New System.Drawing.Point(43, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(127, 25)
        Me.Label49.TabIndex = 4
        Me.Label49.Text = "New, Choosing Library..."
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label50
        '
        Me.Label50.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label50.Image = My.Resources.Resources.alpha_12_indicate_right_gray
        Me.Label50.Location = New System.Drawing.Point(33, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(10, 25)
        Me.Label50.TabIndex = 5
        '
        'Label51
        '
        Me.Label51.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label51.Location = New System.Drawing.Point(0, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(33, 25)
        Me.Label51.TabIndex = 3
        Me.Label51.Text = "File"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.SystemColors.Control
        Me.Label52.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label52.Location = New System.Drawing.Point(0, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(170, 16)
        Me.Label52.TabIndex = 6
        Me.Label52.Text = "menu"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MiserOptionsBlock3
        '
        Me.MiserOptionsBlock3.BoxColor = System.Drawing.Color.LightGreen
        Me.MiserOptionsBlock3.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock3.Controls.Add(Me.Panel3)
        Me.MiserOptionsBlock3.Location = New System.Drawing.Point(9, 308)
        Me.MiserOptionsBlock3.Name = "MiserOptionsBlock3"
        Me.MiserOptionsBlock3.Prompt = "Create libraries before starting work on any characters:"
        Me.MiserOptionsBlock3.PromptBackColor = System.Drawing.Color.Honeydew
        Me.MiserOptionsBlock3.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock3.Size = New System.Drawing.Size(289, 104)
        Me.MiserOptionsBlock3.SubduedTitle = True
        Me.MiserOptionsBlock3.TabIndex = 13
        Me.MiserOptionsBlock3.Title = ""
        Me.MiserOptionsBlock3.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.MiserOptionsBlock3.TitleForeColor = System.Drawing.Color.Black
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.Panel21)
        Me.Panel3.Location = New System.Drawing.Point(9, 47)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(271, 48)
        Me.Panel3.TabIndex = 17
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Location = New System.Drawing.Point(181, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(84, 42)
        Me.Panel5.TabIndex = 16
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 16)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(82, 25)
        Me.Panel6.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Image = My.Resources.Resources.alpha_24_books
        Me.Label2.Location = New System.Drawing.Point(25, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 25)
        Me.Label2.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "toolbar"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel21
        '
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel21.Controls.Add(Me.Panel22)
        Me.Panel21.Controls.Add(Me.Label9)
        Me.Panel21.Location = New System.Drawing.Point(3, 3)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(172, 42)
        Me.Panel21.TabIndex = 15
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.Label4)
        Me.Panel22.Controls.Add(Me.Label5)
        Me.Panel22.Controls.Add(Me.Label6)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(0, 16)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(170, 25)
        Me.Panel22.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(43, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(127, 25)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Manage Your Library"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.Image = My.Resources.Resources.alpha_12_indicate_right_gray
        Me.Label5.Location = New System.Drawing.Point(33, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(10, 25)
        Me.Label5.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 25)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "File"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(170, 16)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "menu"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MiserOptionsBlock4
        '
        Me.MiserOptionsBlock4.BoxColor = System.Drawing.Color.LightGreen
        Me.MiserOptionsBlock4.ContentBackColor = System.Drawing.Color.White
        Me.MiserOptionsBlock4.Controls.Add(Me.Label7)
        Me.MiserOptionsBlock4.Controls.Add(Me.Label22)
        Me.MiserOptionsBlock4.Location = New System.Drawing.Point(9, 418)
        Me.MiserOptionsBlock4.Name = "MiserOptionsBlock4"
        Me.MiserOptionsBlock4.Prompt = ""
        Me.MiserOptionsBlock4.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.MiserOptionsBlock4.PromptForeColor = System.Drawing.Color.Black
        Me.MiserOptionsBlock4.Size = New System.Drawing.Size(289, 144)
        Me.MiserOptionsBlock4.SubduedTitle = True
        Me.MiserOptionsBlock4.TabIndex = 18
        Me.MiserOptionsBlock4.Title = "What's a library?"
        Me.MiserOptionsBlock4.TitleBackColor = System.Drawing.Color.LightGreen
        Me.MiserOptionsBlock4.TitleForeColor = System.Drawing.Color.Black
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 25)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3)
        Me.Label7.MaximumSize = New System.Drawing.Size(271, 0)
        Me.Label7.MinimumSize = New System.Drawing.Size(271, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(271, 39)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "A character's library is the collection of books used to create that character. Y" & _
    "our library is the complete collection of all the books currently available for " & _
    "GCA."
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(9, 70)
        Me.Label22.Margin = New System.Windows.Forms.Padding(3)
        Me.Label22.MaximumSize = New System.Drawing.Size(271, 0)
        Me.Label22.MinimumSize = New System.Drawing.Size(271, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(271, 65)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = resources.GetString("Label22.Text")
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.CheckBox1)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 680)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlBottom.Size = New System.Drawing.Size(307, 17)
        Me.pnlBottom.TabIndex = 12
        Me.pnlBottom.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox1.Location = New System.Drawing.Point(3, 0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(301, 17)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "Please stop cluttering up my GCA with this box."
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(5, 5)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(307, 25)
        Me.pnlTop.TabIndex = 10
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(307, 25)
        Me.lblTitle.TabIndex = 11
        Me.lblTitle.Text = "Getting Started"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BoxNewbieInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSurface)
        Me.Name = "BoxNewbieInfo"
        Me.Size = New System.Drawing.Size(317, 732)
        Me.pnlSurface.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.optBlock.ResumeLayout(False)
        Me.MiserOptionsBlock2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel27.ResumeLayout(False)
        Me.Panel28.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        Me.Panel30.ResumeLayout(False)
        Me.Panel31.ResumeLayout(False)
        Me.MiserOptionsBlock1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel24.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.Panel26.ResumeLayout(False)
        Me.Panel32.ResumeLayout(False)
        Me.MiserOptionsBlock3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.MiserOptionsBlock4.ResumeLayout(False)
        Me.MiserOptionsBlock4.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSurface As System.Windows.Forms.Panel
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents optBlock As GCA5.MiserOptionsBlock
    Friend WithEvents MiserWarningLabel1 As MiserWarningLabel
    Friend WithEvents MiserOptionsBlock2 As MiserOptionsBlock
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents MiserOptionsBlock1 As MiserOptionsBlock
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents MiserOptionsBlock3 As MiserOptionsBlock
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MiserOptionsBlock4 As MiserOptionsBlock
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label

End Class
