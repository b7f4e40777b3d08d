<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFolders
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFolders))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.blockWarning = New GCA5.MiserOptionsBlock()
        Me.lblWarning = New GCA5.MiserWarningLabel()
        Me.blockBase = New GCA5.MiserOptionsBlock()
        Me.pnlPath = New System.Windows.Forms.Panel()
        Me.lblPathInfo = New System.Windows.Forms.Label()
        Me.lblBaseBin = New GCA5.MiserAutoHeightLabel()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.blockFolders = New GCA5.MiserOptionsBlock()
        Me.MiserWarningLabel1 = New GCA5.MiserWarningLabel()
        Me.pnlCharacters = New System.Windows.Forms.Panel()
        Me.lblCharacterBin = New GCA5.MiserAutoHeightLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnBrowseCharacters = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.pnlLibraries = New System.Windows.Forms.Panel()
        Me.lblLibraryBin = New GCA5.MiserAutoHeightLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnBrowseLibraries = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlBooks = New System.Windows.Forms.Panel()
        Me.lblBookBin = New GCA5.MiserAutoHeightLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnBrowseBooks = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlImages = New System.Windows.Forms.Panel()
        Me.lblImageBin = New GCA5.MiserAutoHeightLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnBrowseImages = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblPluginBin = New GCA5.MiserAutoHeightLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnBrowsePlugins = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.pnlContent.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.blockWarning.SuspendLayout()
        Me.blockBase.SuspendLayout()
        Me.pnlPath.SuspendLayout()
        Me.blockFolders.SuspendLayout()
        Me.pnlCharacters.SuspendLayout()
        Me.pnlLibraries.SuspendLayout()
        Me.pnlBooks.SuspendLayout()
        Me.pnlImages.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(391, 583)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(310, 583)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContent.Controls.Add(Me.FlowLayoutPanel1)
        Me.pnlContent.Controls.Add(Me.pnlHeader)
        Me.pnlContent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlContent.Location = New System.Drawing.Point(12, 12)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlContent.Size = New System.Drawing.Size(454, 565)
        Me.pnlContent.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.Controls.Add(Me.blockWarning)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockBase)
        Me.FlowLayoutPanel1.Controls.Add(Me.blockFolders)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(448, 559)
        Me.FlowLayoutPanel1.TabIndex = 9
        '
        'blockWarning
        '
        Me.blockWarning.BoxColor = System.Drawing.Color.Red
        Me.blockWarning.ContentBackColor = System.Drawing.Color.White
        Me.blockWarning.Controls.Add(Me.lblWarning)
        Me.blockWarning.Location = New System.Drawing.Point(3, 3)
        Me.blockWarning.Name = "blockWarning"
        Me.blockWarning.Prompt = ""
        Me.blockWarning.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockWarning.PromptForeColor = System.Drawing.Color.Black
        Me.blockWarning.Size = New System.Drawing.Size(420, 71)
        Me.blockWarning.SubduedTitle = True
        Me.blockWarning.TabIndex = 3
        Me.blockWarning.Title = "Warning"
        Me.blockWarning.TitleBackColor = System.Drawing.Color.Red
        Me.blockWarning.TitleForeColor = System.Drawing.Color.White
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.Color.MistyRose
        Me.lblWarning.ForeColor = System.Drawing.Color.Black
        Me.lblWarning.Image = My.Resources.Resources.alpha_24_error
        Me.lblWarning.Location = New System.Drawing.Point(9, 23)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.ScaleImage = False
        Me.lblWarning.Size = New System.Drawing.Size(402, 39)
        Me.lblWarning.TabIndex = 3
        Me.lblWarning.Text = "Avoid using My Documents as the base folder if possible. Instead, use another fol" & _
            "der within My Documents, such as ""GURPS Character Assistant 5"" or ""GCA5""."
        '
        'blockBase
        '
        Me.blockBase.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockBase.ContentBackColor = System.Drawing.Color.White
        Me.blockBase.Controls.Add(Me.pnlPath)
        Me.blockBase.Location = New System.Drawing.Point(3, 80)
        Me.blockBase.Name = "blockBase"
        Me.blockBase.Prompt = "This is the base folder to find any other folders within. This is usually a folde" & _
            "r inside your My Documents folder."
        Me.blockBase.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockBase.PromptForeColor = System.Drawing.Color.Black
        Me.blockBase.Size = New System.Drawing.Size(420, 154)
        Me.blockBase.SubduedTitle = True
        Me.blockBase.TabIndex = 0
        Me.blockBase.Title = "Base Folder"
        Me.blockBase.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockBase.TitleForeColor = System.Drawing.Color.Black
        '
        'pnlPath
        '
        Me.pnlPath.Controls.Add(Me.lblPathInfo)
        Me.pnlPath.Controls.Add(Me.lblBaseBin)
        Me.pnlPath.Controls.Add(Me.btnBrowse)
        Me.pnlPath.Location = New System.Drawing.Point(9, 61)
        Me.pnlPath.Name = "pnlPath"
        Me.pnlPath.Size = New System.Drawing.Size(402, 84)
        Me.pnlPath.TabIndex = 1
        '
        'lblPathInfo
        '
        Me.lblPathInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblPathInfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblPathInfo.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblPathInfo.Location = New System.Drawing.Point(0, 37)
        Me.lblPathInfo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.lblPathInfo.Name = "lblPathInfo"
        Me.lblPathInfo.Size = New System.Drawing.Size(402, 47)
        Me.lblPathInfo.TabIndex = 8
        Me.lblPathInfo.Text = resources.GetString("lblPathInfo.Text")
        '
        'lblBaseBin
        '
        Me.lblBaseBin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBaseBin.BackColor = System.Drawing.SystemColors.Window
        Me.lblBaseBin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBaseBin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblBaseBin.Location = New System.Drawing.Point(0, 0)
        Me.lblBaseBin.Name = "lblBaseBin"
        Me.lblBaseBin.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblBaseBin.Size = New System.Drawing.Size(327, 34)
        Me.lblBaseBin.TabIndex = 7
        Me.lblBaseBin.TabStop = False
        Me.lblBaseBin.Text = "C:\Users\jdoe\Documents\Gaming\Gaming Resources & Books\GURPS 4th Ed. Books"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(327, 0)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 21)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'blockFolders
        '
        Me.blockFolders.BoxColor = System.Drawing.Color.Gainsboro
        Me.blockFolders.ContentBackColor = System.Drawing.Color.White
        Me.blockFolders.Controls.Add(Me.MiserWarningLabel1)
        Me.blockFolders.Controls.Add(Me.pnlCharacters)
        Me.blockFolders.Controls.Add(Me.pnlLibraries)
        Me.blockFolders.Controls.Add(Me.pnlBooks)
        Me.blockFolders.Controls.Add(Me.pnlImages)
        Me.blockFolders.Controls.Add(Me.Panel2)
        Me.blockFolders.Location = New System.Drawing.Point(3, 240)
        Me.blockFolders.Name = "blockFolders"
        Me.blockFolders.Prompt = "All the other folders GCA looks for."
        Me.blockFolders.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockFolders.PromptForeColor = System.Drawing.Color.Black
        Me.blockFolders.Size = New System.Drawing.Size(420, 297)
        Me.blockFolders.SubduedTitle = True
        Me.blockFolders.TabIndex = 1
        Me.blockFolders.Title = "Other Folders"
        Me.blockFolders.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.blockFolders.TitleForeColor = System.Drawing.Color.Black
        '
        'MiserWarningLabel1
        '
        Me.MiserWarningLabel1.BackColor = System.Drawing.SystemColors.Info
        Me.MiserWarningLabel1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MiserWarningLabel1.Image = My.Resources.Resources.alpha_24_information
        Me.MiserWarningLabel1.Location = New System.Drawing.Point(9, 49)
        Me.MiserWarningLabel1.Name = "MiserWarningLabel1"
        Me.MiserWarningLabel1.ScaleImage = False
        Me.MiserWarningLabel1.Size = New System.Drawing.Size(402, 39)
        Me.MiserWarningLabel1.TabIndex = 12
        Me.MiserWarningLabel1.Text = "In the folder locations below, %base% represents the Base Folder you set above. I" & _
            "f it's not used to begin the folder location, then that folder is not found with" & _
            "in the Base Folder."
        '
        'pnlCharacters
        '
        Me.pnlCharacters.Controls.Add(Me.lblCharacterBin)
        Me.pnlCharacters.Controls.Add(Me.Label10)
        Me.pnlCharacters.Controls.Add(Me.btnBrowseCharacters)
        Me.pnlCharacters.Controls.Add(Me.Label11)
        Me.pnlCharacters.Location = New System.Drawing.Point(9, 94)
        Me.pnlCharacters.Name = "pnlCharacters"
        Me.pnlCharacters.Size = New System.Drawing.Size(402, 34)
        Me.pnlCharacters.TabIndex = 10
        '
        'lblCharacterBin
        '
        Me.lblCharacterBin.BackColor = System.Drawing.SystemColors.Window
        Me.lblCharacterBin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCharacterBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCharacterBin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCharacterBin.Location = New System.Drawing.Point(58, 0)
        Me.lblCharacterBin.Name = "lblCharacterBin"
        Me.lblCharacterBin.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblCharacterBin.Size = New System.Drawing.Size(269, 21)
        Me.lblCharacterBin.TabIndex = 7
        Me.lblCharacterBin.Text = "%user%\Books"
        '
        'Label10
        '
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(58, 21)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Characters"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowseCharacters
        '
        Me.btnBrowseCharacters.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBrowseCharacters.Location = New System.Drawing.Point(327, 0)
        Me.btnBrowseCharacters.Name = "btnBrowseCharacters"
        Me.btnBrowseCharacters.Size = New System.Drawing.Size(75, 21)
        Me.btnBrowseCharacters.TabIndex = 2
        Me.btnBrowseCharacters.Text = "Browse..."
        Me.btnBrowseCharacters.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Info
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label11.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label11.Location = New System.Drawing.Point(0, 21)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(402, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Where your characters are found."
        '
        'pnlLibraries
        '
        Me.pnlLibraries.Controls.Add(Me.lblLibraryBin)
        Me.pnlLibraries.Controls.Add(Me.Label2)
        Me.pnlLibraries.Controls.Add(Me.btnBrowseLibraries)
        Me.pnlLibraries.Controls.Add(Me.Label12)
        Me.pnlLibraries.Location = New System.Drawing.Point(9, 134)
        Me.pnlLibraries.Name = "pnlLibraries"
        Me.pnlLibraries.Size = New System.Drawing.Size(402, 34)
        Me.pnlLibraries.TabIndex = 13
        '
        'lblLibraryBin
        '
        Me.lblLibraryBin.BackColor = System.Drawing.SystemColors.Window
        Me.lblLibraryBin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLibraryBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLibraryBin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblLibraryBin.Location = New System.Drawing.Point(58, 0)
        Me.lblLibraryBin.Name = "lblLibraryBin"
        Me.lblLibraryBin.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblLibraryBin.Size = New System.Drawing.Size(269, 21)
        Me.lblLibraryBin.TabIndex = 7
        Me.lblLibraryBin.Text = "%user%\Books"
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 21)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Libraries"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowseLibraries
        '
        Me.btnBrowseLibraries.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBrowseLibraries.Location = New System.Drawing.Point(327, 0)
        Me.btnBrowseLibraries.Name = "btnBrowseLibraries"
        Me.btnBrowseLibraries.Size = New System.Drawing.Size(75, 21)
        Me.btnBrowseLibraries.TabIndex = 2
        Me.btnBrowseLibraries.Text = "Browse..."
        Me.btnBrowseLibraries.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Info
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label12.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label12.Location = New System.Drawing.Point(0, 21)
        Me.Label12.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(402, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Where your characters' libraries are found."
        '
        'pnlBooks
        '
        Me.pnlBooks.Controls.Add(Me.lblBookBin)
        Me.pnlBooks.Controls.Add(Me.Label8)
        Me.pnlBooks.Controls.Add(Me.btnBrowseBooks)
        Me.pnlBooks.Controls.Add(Me.Label9)
        Me.pnlBooks.Location = New System.Drawing.Point(9, 174)
        Me.pnlBooks.Name = "pnlBooks"
        Me.pnlBooks.Size = New System.Drawing.Size(402, 34)
        Me.pnlBooks.TabIndex = 14
        '
        'lblBookBin
        '
        Me.lblBookBin.BackColor = System.Drawing.SystemColors.Window
        Me.lblBookBin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBookBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBookBin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblBookBin.Location = New System.Drawing.Point(58, 0)
        Me.lblBookBin.Name = "lblBookBin"
        Me.lblBookBin.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblBookBin.Size = New System.Drawing.Size(269, 21)
        Me.lblBookBin.TabIndex = 7
        Me.lblBookBin.Text = "%user%\Books"
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 21)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Books"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowseBooks
        '
        Me.btnBrowseBooks.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBrowseBooks.Location = New System.Drawing.Point(327, 0)
        Me.btnBrowseBooks.Name = "btnBrowseBooks"
        Me.btnBrowseBooks.Size = New System.Drawing.Size(75, 21)
        Me.btnBrowseBooks.TabIndex = 2
        Me.btnBrowseBooks.Text = "Browse..."
        Me.btnBrowseBooks.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Info
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label9.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label9.Location = New System.Drawing.Point(0, 21)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(402, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Where your custom book files are found."
        '
        'pnlImages
        '
        Me.pnlImages.Controls.Add(Me.lblImageBin)
        Me.pnlImages.Controls.Add(Me.Label6)
        Me.pnlImages.Controls.Add(Me.btnBrowseImages)
        Me.pnlImages.Controls.Add(Me.Label13)
        Me.pnlImages.Location = New System.Drawing.Point(9, 214)
        Me.pnlImages.Name = "pnlImages"
        Me.pnlImages.Size = New System.Drawing.Size(402, 34)
        Me.pnlImages.TabIndex = 15
        '
        'lblImageBin
        '
        Me.lblImageBin.BackColor = System.Drawing.SystemColors.Window
        Me.lblImageBin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblImageBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblImageBin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblImageBin.Location = New System.Drawing.Point(58, 0)
        Me.lblImageBin.Name = "lblImageBin"
        Me.lblImageBin.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblImageBin.Size = New System.Drawing.Size(269, 21)
        Me.lblImageBin.TabIndex = 7
        Me.lblImageBin.Text = "%user%\Books"
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 21)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Images"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowseImages
        '
        Me.btnBrowseImages.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBrowseImages.Location = New System.Drawing.Point(327, 0)
        Me.btnBrowseImages.Name = "btnBrowseImages"
        Me.btnBrowseImages.Size = New System.Drawing.Size(75, 21)
        Me.btnBrowseImages.TabIndex = 2
        Me.btnBrowseImages.Text = "Browse..."
        Me.btnBrowseImages.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Info
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label13.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label13.Location = New System.Drawing.Point(0, 21)
        Me.Label13.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(402, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Where special images are found."
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblPluginBin)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.btnBrowsePlugins)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(9, 254)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(402, 34)
        Me.Panel2.TabIndex = 16
        '
        'lblPluginBin
        '
        Me.lblPluginBin.BackColor = System.Drawing.SystemColors.Window
        Me.lblPluginBin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPluginBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPluginBin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPluginBin.Location = New System.Drawing.Point(58, 0)
        Me.lblPluginBin.Name = "lblPluginBin"
        Me.lblPluginBin.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblPluginBin.Size = New System.Drawing.Size(269, 21)
        Me.lblPluginBin.TabIndex = 7
        Me.lblPluginBin.Text = "%user%\Books"
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 21)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Plugins"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowsePlugins
        '
        Me.btnBrowsePlugins.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBrowsePlugins.Location = New System.Drawing.Point(327, 0)
        Me.btnBrowsePlugins.Name = "btnBrowsePlugins"
        Me.btnBrowsePlugins.Size = New System.Drawing.Size(75, 21)
        Me.btnBrowsePlugins.TabIndex = 2
        Me.btnBrowsePlugins.Text = "Browse..."
        Me.btnBrowsePlugins.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Info
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label5.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label5.Location = New System.Drawing.Point(0, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(402, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Where your plugins are found."
        '
        'pnlHeader
        '
        Me.pnlHeader.AutoSize = True
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(3, 3)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(448, 0)
        Me.pnlHeader.TabIndex = 8
        '
        'frmFolders
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(478, 618)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(480, 400)
        Me.Name = "frmFolders"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Folder Locations"
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.blockWarning.ResumeLayout(False)
        Me.blockBase.ResumeLayout(False)
        Me.pnlPath.ResumeLayout(False)
        Me.blockFolders.ResumeLayout(False)
        Me.pnlCharacters.ResumeLayout(False)
        Me.pnlLibraries.ResumeLayout(False)
        Me.pnlBooks.ResumeLayout(False)
        Me.pnlImages.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents blockBase As GCA5.MiserOptionsBlock
    Friend WithEvents pnlPath As System.Windows.Forms.Panel
    Friend WithEvents lblBaseBin As GCA5.MiserAutoHeightLabel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents blockFolders As GCA5.MiserOptionsBlock
    Friend WithEvents pnlCharacters As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblCharacterBin As GCA5.MiserAutoHeightLabel
    Friend WithEvents btnBrowseCharacters As System.Windows.Forms.Button
    Friend WithEvents MiserWarningLabel1 As GCA5.MiserWarningLabel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblPathInfo As System.Windows.Forms.Label
    Friend WithEvents pnlLibraries As System.Windows.Forms.Panel
    Friend WithEvents lblLibraryBin As GCA5.MiserAutoHeightLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseLibraries As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents pnlBooks As System.Windows.Forms.Panel
    Friend WithEvents lblBookBin As GCA5.MiserAutoHeightLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseBooks As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlImages As System.Windows.Forms.Panel
    Friend WithEvents lblImageBin As GCA5.MiserAutoHeightLabel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseImages As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblPluginBin As GCA5.MiserAutoHeightLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnBrowsePlugins As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents blockWarning As GCA5.MiserOptionsBlock
    Friend WithEvents lblWarning As GCA5.MiserWarningLabel
End Class
