<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManageLibrary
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManageLibrary))
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.splitLibrary = New System.Windows.Forms.SplitContainer
        Me.pnlLibraries = New System.Windows.Forms.Panel
        Me.lvLibraries = New System.Windows.Forms.ListView
        Me.ImageListLargeLibs = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListSmallLibs = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.toolstripLibraries = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolbitNew = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonDuplicate = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonRemoveLibrary = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.toolbuttonRenameLibrary = New System.Windows.Forms.ToolStripButton
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.splitBooks = New System.Windows.Forms.SplitContainer
        Me.pnlBooks = New System.Windows.Forms.Panel
        Me.lvBooks = New System.Windows.Forms.ListView
        Me.ImageListLargeBooks = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListSmallBooks = New System.Windows.Forms.ImageList(Me.components)
        Me.toolstripBooks = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolbuttonBooksSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolbuttonRemoveBooks = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonModify = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonBooksSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolbuttonUp = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonDown = New System.Windows.Forms.ToolStripButton
        Me.pnlAvailable = New System.Windows.Forms.Panel
        Me.lvAvailable = New System.Windows.Forms.ListView
        Me.ImageListLargeAvail = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListSmallAvail = New System.Windows.Forms.ImageList(Me.components)
        Me.toolstripAvailable = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.toolbuttonSysBooks = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonUserBooks = New System.Windows.Forms.ToolStripButton
        Me.toolbuttonChangeUserFolder = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.toolbuttonAdd = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.Errors = New GCA5.usrErrorLister
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.Panel1.SuspendLayout()
        CType(Me.splitLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitLibrary.Panel1.SuspendLayout()
        Me.splitLibrary.Panel2.SuspendLayout()
        Me.splitLibrary.SuspendLayout()
        Me.pnlLibraries.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.toolstripLibraries.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.splitBooks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitBooks.Panel1.SuspendLayout()
        Me.splitBooks.Panel2.SuspendLayout()
        Me.splitBooks.SuspendLayout()
        Me.pnlBooks.SuspendLayout()
        Me.toolstripBooks.SuspendLayout()
        Me.pnlAvailable.SuspendLayout()
        Me.toolstripAvailable.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(537, 407)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 33
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.splitLibrary)
        Me.Panel1.Controls.Add(Me.Errors)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(600, 389)
        Me.Panel1.TabIndex = 35
        '
        'splitLibrary
        '
        Me.splitLibrary.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitLibrary.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitLibrary.Location = New System.Drawing.Point(3, 3)
        Me.splitLibrary.Name = "splitLibrary"
        Me.splitLibrary.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitLibrary.Panel1
        '
        Me.splitLibrary.Panel1.Controls.Add(Me.pnlLibraries)
        '
        'splitLibrary.Panel2
        '
        Me.splitLibrary.Panel2.Controls.Add(Me.Panel3)
        Me.splitLibrary.Size = New System.Drawing.Size(594, 338)
        Me.splitLibrary.SplitterDistance = 110
        Me.splitLibrary.TabIndex = 44
        '
        'pnlLibraries
        '
        Me.pnlLibraries.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLibraries.Controls.Add(Me.lvLibraries)
        Me.pnlLibraries.Controls.Add(Me.Panel2)
        Me.pnlLibraries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLibraries.Location = New System.Drawing.Point(0, 0)
        Me.pnlLibraries.Name = "pnlLibraries"
        Me.pnlLibraries.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlLibraries.Size = New System.Drawing.Size(594, 110)
        Me.pnlLibraries.TabIndex = 42
        '
        'lvLibraries
        '
        Me.lvLibraries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvLibraries.HideSelection = False
        Me.lvLibraries.LargeImageList = Me.ImageListLargeLibs
        Me.lvLibraries.Location = New System.Drawing.Point(3, 35)
        Me.lvLibraries.MultiSelect = False
        Me.lvLibraries.Name = "lvLibraries"
        Me.lvLibraries.Size = New System.Drawing.Size(588, 72)
        Me.lvLibraries.SmallImageList = Me.ImageListSmallLibs
        Me.lvLibraries.TabIndex = 37
        Me.lvLibraries.UseCompatibleStateImageBehavior = False
        Me.lvLibraries.View = System.Windows.Forms.View.List
        '
        'ImageListLargeLibs
        '
        Me.ImageListLargeLibs.ImageStream = CType(resources.GetObject("ImageListLargeLibs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLargeLibs.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLargeLibs.Images.SetKeyName(0, "Script.png")
        Me.ImageListLargeLibs.Images.SetKeyName(1, "Books.png")
        Me.ImageListLargeLibs.Images.SetKeyName(2, "books_with_green_tag_48.png")
        '
        'ImageListSmallLibs
        '
        Me.ImageListSmallLibs.ImageStream = CType(resources.GetObject("ImageListSmallLibs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmallLibs.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSmallLibs.Images.SetKeyName(0, "Script.png")
        Me.ImageListSmallLibs.Images.SetKeyName(1, "Books.png")
        Me.ImageListSmallLibs.Images.SetKeyName(2, "books_with_green_tag_24.png")
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.Panel2.Controls.Add(Me.toolstripLibraries)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(588, 32)
        Me.Panel2.TabIndex = 41
        '
        'toolstripLibraries
        '
        Me.toolstripLibraries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolstripLibraries.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolstripLibraries.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolstripLibraries.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripDropDownButton1, Me.ToolStripSeparator1, Me.ToolStripSeparator3, Me.toolbitNew, Me.toolbuttonDuplicate, Me.toolbuttonRemoveLibrary, Me.ToolStripSeparator4, Me.toolbuttonRenameLibrary})
        Me.toolstripLibraries.Location = New System.Drawing.Point(0, 0)
        Me.toolstripLibraries.Name = "toolstripLibraries"
        Me.toolstripLibraries.Size = New System.Drawing.Size(588, 32)
        Me.toolstripLibraries.TabIndex = 40
        Me.toolstripLibraries.Text = "View"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(43, 29)
        Me.ToolStripLabel1.Text = "Library"
        Me.ToolStripLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.view_details
        Me.ToolStripDropDownButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(68, 29)
        Me.ToolStripDropDownButton1.Text = "Tiles"
        Me.ToolStripDropDownButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton1.ToolTipText = "Change Display View"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = CType(resources.GetObject("ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem1.Text = "Large Icons"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.view_small_icons
        Me.ToolStripMenuItem2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem2.Text = "Small Icons"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Image = My.Resources.Resources.view_list
        Me.ToolStripMenuItem3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem3.Text = "List"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Image = My.Resources.Resources.view_details
        Me.ToolStripMenuItem4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem4.Text = "Details"
        Me.ToolStripMenuItem4.Visible = False
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Image = My.Resources.Resources.view_details
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem5.Text = "Tiles"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 32)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 32)
        '
        'toolbitNew
        '
        Me.toolbitNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbitNew.Image = My.Resources.Resources.toolbit_24_new
        Me.toolbitNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolbitNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbitNew.Name = "toolbitNew"
        Me.toolbitNew.Size = New System.Drawing.Size(28, 29)
        Me.toolbitNew.Text = "New Library"
        Me.toolbitNew.ToolTipText = "New"
        '
        'toolbuttonDuplicate
        '
        Me.toolbuttonDuplicate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonDuplicate.Image = My.Resources.Resources.alpha_24_copy
        Me.toolbuttonDuplicate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonDuplicate.Name = "toolbuttonDuplicate"
        Me.toolbuttonDuplicate.Size = New System.Drawing.Size(28, 29)
        Me.toolbuttonDuplicate.Text = "Duplicate Library"
        '
        'toolbuttonRemoveLibrary
        '
        Me.toolbuttonRemoveLibrary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonRemoveLibrary.Image = My.Resources.Resources.toolbit_24_delete
        Me.toolbuttonRemoveLibrary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonRemoveLibrary.Name = "toolbuttonRemoveLibrary"
        Me.toolbuttonRemoveLibrary.Size = New System.Drawing.Size(28, 29)
        Me.toolbuttonRemoveLibrary.Text = "Delete Library"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 32)
        '
        'toolbuttonRenameLibrary
        '
        Me.toolbuttonRenameLibrary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonRenameLibrary.Image = My.Resources.Resources.toolbit_24_rename
        Me.toolbuttonRenameLibrary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonRenameLibrary.Name = "toolbuttonRenameLibrary"
        Me.toolbuttonRenameLibrary.Size = New System.Drawing.Size(28, 29)
        Me.toolbuttonRenameLibrary.Text = "Change Library Name"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Window
        Me.Panel3.Controls.Add(Me.splitBooks)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(594, 224)
        Me.Panel3.TabIndex = 0
        '
        'splitBooks
        '
        Me.splitBooks.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.splitBooks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitBooks.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitBooks.Location = New System.Drawing.Point(0, 0)
        Me.splitBooks.Name = "splitBooks"
        Me.splitBooks.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitBooks.Panel1
        '
        Me.splitBooks.Panel1.Controls.Add(Me.pnlBooks)
        '
        'splitBooks.Panel2
        '
        Me.splitBooks.Panel2.Controls.Add(Me.pnlAvailable)
        Me.splitBooks.Size = New System.Drawing.Size(594, 224)
        Me.splitBooks.SplitterDistance = 113
        Me.splitBooks.TabIndex = 44
        '
        'pnlBooks
        '
        Me.pnlBooks.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBooks.Controls.Add(Me.lvBooks)
        Me.pnlBooks.Controls.Add(Me.toolstripBooks)
        Me.pnlBooks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBooks.Location = New System.Drawing.Point(0, 0)
        Me.pnlBooks.Name = "pnlBooks"
        Me.pnlBooks.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlBooks.Size = New System.Drawing.Size(594, 113)
        Me.pnlBooks.TabIndex = 43
        '
        'lvBooks
        '
        Me.lvBooks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBooks.HideSelection = False
        Me.lvBooks.LargeImageList = Me.ImageListLargeBooks
        Me.lvBooks.Location = New System.Drawing.Point(3, 34)
        Me.lvBooks.Name = "lvBooks"
        Me.lvBooks.Size = New System.Drawing.Size(588, 76)
        Me.lvBooks.SmallImageList = Me.ImageListSmallBooks
        Me.lvBooks.TabIndex = 36
        Me.lvBooks.UseCompatibleStateImageBehavior = False
        '
        'ImageListLargeBooks
        '
        Me.ImageListLargeBooks.ImageStream = CType(resources.GetObject("ImageListLargeBooks.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLargeBooks.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLargeBooks.Images.SetKeyName(0, "Bookmark-Error 2.png")
        Me.ImageListLargeBooks.Images.SetKeyName(1, "Bookmark.png")
        Me.ImageListLargeBooks.Images.SetKeyName(2, "Report-Bound-Error 2.png")
        Me.ImageListLargeBooks.Images.SetKeyName(3, "Report-Bound.png")
        '
        'ImageListSmallBooks
        '
        Me.ImageListSmallBooks.ImageStream = CType(resources.GetObject("ImageListSmallBooks.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmallBooks.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSmallBooks.Images.SetKeyName(0, "Bookmark-Error 2.png")
        Me.ImageListSmallBooks.Images.SetKeyName(1, "Bookmark.png")
        Me.ImageListSmallBooks.Images.SetKeyName(2, "Report-Bound-Error 2.png")
        Me.ImageListSmallBooks.Images.SetKeyName(3, "Report-Bound.png")
        '
        'toolstripBooks
        '
        Me.toolstripBooks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolstripBooks.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolstripBooks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.ToolStripDropDownButton2, Me.ToolStripSeparator2, Me.toolbuttonBooksSep1, Me.toolbuttonRemoveBooks, Me.toolbuttonModify, Me.toolbuttonBooksSep2, Me.toolbuttonUp, Me.toolbuttonDown})
        Me.toolstripBooks.Location = New System.Drawing.Point(3, 3)
        Me.toolstripBooks.Name = "toolstripBooks"
        Me.toolstripBooks.Size = New System.Drawing.Size(588, 31)
        Me.toolstripBooks.TabIndex = 41
        Me.toolstripBooks.Text = "View"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(88, 28)
        Me.ToolStripLabel2.Text = "Included Books"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10})
        Me.ToolStripDropDownButton2.Image = My.Resources.Resources.view_details
        Me.ToolStripDropDownButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(68, 28)
        Me.ToolStripDropDownButton2.Text = "Tiles"
        Me.ToolStripDropDownButton2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton2.ToolTipText = "Change Display View"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Image = CType(resources.GetObject("ToolStripMenuItem6.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem6.Text = "Large Icons"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Image = My.Resources.Resources.view_small_icons
        Me.ToolStripMenuItem7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem7.Text = "Small Icons"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Image = My.Resources.Resources.view_list
        Me.ToolStripMenuItem8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem8.Text = "List"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Image = My.Resources.Resources.view_details
        Me.ToolStripMenuItem9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem9.Text = "Details"
        Me.ToolStripMenuItem9.Visible = False
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Image = My.Resources.Resources.view_details
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem10.Text = "Tiles"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'toolbuttonBooksSep1
        '
        Me.toolbuttonBooksSep1.Name = "toolbuttonBooksSep1"
        Me.toolbuttonBooksSep1.Size = New System.Drawing.Size(6, 31)
        '
        'toolbuttonRemoveBooks
        '
        Me.toolbuttonRemoveBooks.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonRemoveBooks.Image = My.Resources.Resources.toolbit_24_delete
        Me.toolbuttonRemoveBooks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonRemoveBooks.Name = "toolbuttonRemoveBooks"
        Me.toolbuttonRemoveBooks.Size = New System.Drawing.Size(28, 28)
        Me.toolbuttonRemoveBooks.Text = "Delete Books"
        '
        'toolbuttonModify
        '
        Me.toolbuttonModify.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolbuttonModify.Image = CType(resources.GetObject("toolbuttonModify.Image"), System.Drawing.Image)
        Me.toolbuttonModify.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonModify.Name = "toolbuttonModify"
        Me.toolbuttonModify.Size = New System.Drawing.Size(113, 28)
        Me.toolbuttonModify.Text = "Manage Books"
        '
        'toolbuttonBooksSep2
        '
        Me.toolbuttonBooksSep2.Name = "toolbuttonBooksSep2"
        Me.toolbuttonBooksSep2.Size = New System.Drawing.Size(6, 31)
        '
        'toolbuttonUp
        '
        Me.toolbuttonUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonUp.Image = My.Resources.Resources.toolbit_24_up
        Me.toolbuttonUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonUp.Name = "toolbuttonUp"
        Me.toolbuttonUp.Size = New System.Drawing.Size(28, 28)
        Me.toolbuttonUp.Text = "Shift Books Up"
        '
        'toolbuttonDown
        '
        Me.toolbuttonDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonDown.Image = My.Resources.Resources.toolbit_24_down
        Me.toolbuttonDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonDown.Name = "toolbuttonDown"
        Me.toolbuttonDown.Size = New System.Drawing.Size(28, 28)
        Me.toolbuttonDown.Text = "Shift Books Down"
        '
        'pnlAvailable
        '
        Me.pnlAvailable.BackColor = System.Drawing.SystemColors.Window
        Me.pnlAvailable.Controls.Add(Me.lvAvailable)
        Me.pnlAvailable.Controls.Add(Me.toolstripAvailable)
        Me.pnlAvailable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAvailable.Location = New System.Drawing.Point(0, 0)
        Me.pnlAvailable.Name = "pnlAvailable"
        Me.pnlAvailable.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlAvailable.Size = New System.Drawing.Size(594, 107)
        Me.pnlAvailable.TabIndex = 36
        '
        'lvAvailable
        '
        Me.lvAvailable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAvailable.HideSelection = False
        Me.lvAvailable.LargeImageList = Me.ImageListLargeAvail
        Me.lvAvailable.Location = New System.Drawing.Point(3, 34)
        Me.lvAvailable.Name = "lvAvailable"
        Me.lvAvailable.Size = New System.Drawing.Size(588, 70)
        Me.lvAvailable.SmallImageList = Me.ImageListSmallAvail
        Me.lvAvailable.TabIndex = 1
        Me.lvAvailable.UseCompatibleStateImageBehavior = False
        '
        'ImageListLargeAvail
        '
        Me.ImageListLargeAvail.ImageStream = CType(resources.GetObject("ImageListLargeAvail.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLargeAvail.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLargeAvail.Images.SetKeyName(0, "Bookmark.png")
        Me.ImageListLargeAvail.Images.SetKeyName(1, "Report-Bound.png")
        Me.ImageListLargeAvail.Images.SetKeyName(2, "folder_closed_bookmark_48.png")
        Me.ImageListLargeAvail.Images.SetKeyName(3, "folder_closed_report_48.png")
        Me.ImageListLargeAvail.Images.SetKeyName(4, "folder_closed_bookmark_undo_48.png")
        Me.ImageListLargeAvail.Images.SetKeyName(5, "folder_closed_report_undo_48.png")
        '
        'ImageListSmallAvail
        '
        Me.ImageListSmallAvail.ImageStream = CType(resources.GetObject("ImageListSmallAvail.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmallAvail.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSmallAvail.Images.SetKeyName(0, "Bookmark.png")
        Me.ImageListSmallAvail.Images.SetKeyName(1, "Report-Bound.png")
        Me.ImageListSmallAvail.Images.SetKeyName(2, "folder_closed_bookmark_24.png")
        Me.ImageListSmallAvail.Images.SetKeyName(3, "folder_closed_report_24.png")
        Me.ImageListSmallAvail.Images.SetKeyName(4, "folder_closed_bookmark_undo_24.png")
        Me.ImageListSmallAvail.Images.SetKeyName(5, "folder_closed_report_undo_24.png")
        '
        'toolstripAvailable
        '
        Me.toolstripAvailable.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolstripAvailable.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolstripAvailable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel3, Me.toolbuttonSysBooks, Me.toolbuttonUserBooks, Me.ToolStripSeparator7, Me.toolbuttonChangeUserFolder, Me.ToolStripSeparator6, Me.toolbuttonAdd, Me.ToolStripDropDownButton3, Me.ToolStripSeparator5})
        Me.toolstripAvailable.Location = New System.Drawing.Point(3, 3)
        Me.toolstripAvailable.Name = "toolstripAvailable"
        Me.toolstripAvailable.Size = New System.Drawing.Size(588, 31)
        Me.toolstripAvailable.TabIndex = 38
        Me.toolstripAvailable.Text = "ToolStrip1"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(39, 28)
        Me.ToolStripLabel3.Text = "Show:"
        '
        'toolbuttonSysBooks
        '
        Me.toolbuttonSysBooks.Checked = True
        Me.toolbuttonSysBooks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolbuttonSysBooks.Image = CType(resources.GetObject("toolbuttonSysBooks.Image"), System.Drawing.Image)
        Me.toolbuttonSysBooks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonSysBooks.Name = "toolbuttonSysBooks"
        Me.toolbuttonSysBooks.Size = New System.Drawing.Size(106, 28)
        Me.toolbuttonSysBooks.Text = "GURPS Books"
        Me.toolbuttonSysBooks.ToolTipText = "Display GURPS Books"
        '
        'toolbuttonUserBooks
        '
        Me.toolbuttonUserBooks.Image = CType(resources.GetObject("toolbuttonUserBooks.Image"), System.Drawing.Image)
        Me.toolbuttonUserBooks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonUserBooks.Name = "toolbuttonUserBooks"
        Me.toolbuttonUserBooks.Size = New System.Drawing.Size(93, 28)
        Me.toolbuttonUserBooks.Text = "User Books"
        Me.toolbuttonUserBooks.ToolTipText = "Display User Books"
        '
        'toolbuttonChangeUserFolder
        '
        Me.toolbuttonChangeUserFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbuttonChangeUserFolder.Image = My.Resources.Resources.alpha_24_user_folder
        Me.toolbuttonChangeUserFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonChangeUserFolder.Name = "toolbuttonChangeUserFolder"
        Me.toolbuttonChangeUserFolder.Size = New System.Drawing.Size(28, 28)
        Me.toolbuttonChangeUserFolder.Text = "Browse..."
        Me.toolbuttonChangeUserFolder.ToolTipText = "Change User Books Folder..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 31)
        '
        'toolbuttonAdd
        '
        Me.toolbuttonAdd.Image = My.Resources.Resources.alpha_24_books
        Me.toolbuttonAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbuttonAdd.Name = "toolbuttonAdd"
        Me.toolbuttonAdd.Size = New System.Drawing.Size(155, 28)
        Me.toolbuttonAdd.Text = "Add to Included Books"
        '
        'ToolStripDropDownButton3
        '
        Me.ToolStripDropDownButton3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15})
        Me.ToolStripDropDownButton3.Image = My.Resources.Resources.view_details
        Me.ToolStripDropDownButton3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton3.Name = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton3.Size = New System.Drawing.Size(68, 28)
        Me.ToolStripDropDownButton3.Text = "Tiles"
        Me.ToolStripDropDownButton3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton3.ToolTipText = "Change Display View"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Image = CType(resources.GetObject("ToolStripMenuItem11.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem11.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem11.Text = "Large Icons"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Image = My.Resources.Resources.view_small_icons
        Me.ToolStripMenuItem12.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem12.Text = "Small Icons"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Image = My.Resources.Resources.view_list
        Me.ToolStripMenuItem13.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem13.Text = "List"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Image = My.Resources.Resources.view_details
        Me.ToolStripMenuItem14.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem14.Text = "Details"
        Me.ToolStripMenuItem14.Visible = False
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Image = My.Resources.Resources.view_details
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(142, 30)
        Me.ToolStripMenuItem15.Text = "Tiles"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
        '
        'Errors
        '
        Me.Errors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Errors.Location = New System.Drawing.Point(3, 341)
        Me.Errors.Name = "Errors"
        Me.Errors.Size = New System.Drawing.Size(594, 45)
        Me.Errors.TabIndex = 47
        Me.Errors.Visible = False
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 31)
        '
        'frmManageLibrary
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmManageLibrary"
        Me.Text = "Manage Your Library"
        Me.Panel1.ResumeLayout(False)
        Me.splitLibrary.Panel1.ResumeLayout(False)
        Me.splitLibrary.Panel2.ResumeLayout(False)
        CType(Me.splitLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitLibrary.ResumeLayout(False)
        Me.pnlLibraries.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.toolstripLibraries.ResumeLayout(False)
        Me.toolstripLibraries.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.splitBooks.Panel1.ResumeLayout(False)
        Me.splitBooks.Panel2.ResumeLayout(False)
        CType(Me.splitBooks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitBooks.ResumeLayout(False)
        Me.pnlBooks.ResumeLayout(False)
        Me.pnlBooks.PerformLayout()
        Me.toolstripBooks.ResumeLayout(False)
        Me.toolstripBooks.PerformLayout()
        Me.pnlAvailable.ResumeLayout(False)
        Me.pnlAvailable.PerformLayout()
        Me.toolstripAvailable.ResumeLayout(False)
        Me.toolstripAvailable.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lvBooks As System.Windows.Forms.ListView
    Friend WithEvents lvLibraries As System.Windows.Forms.ListView
    Friend WithEvents ImageListLargeLibs As System.Windows.Forms.ImageList
    Friend WithEvents ImageListSmallLibs As System.Windows.Forms.ImageList
    Friend WithEvents ImageListLargeBooks As System.Windows.Forms.ImageList
    Friend WithEvents ImageListSmallBooks As System.Windows.Forms.ImageList
    Friend WithEvents toolstripLibraries As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolstripBooks As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton2 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlLibraries As System.Windows.Forms.Panel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbitNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlBooks As System.Windows.Forms.Panel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbuttonRemoveLibrary As System.Windows.Forms.ToolStripButton
    Friend WithEvents splitLibrary As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlAvailable As System.Windows.Forms.Panel
    Friend WithEvents lvAvailable As System.Windows.Forms.ListView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents splitBooks As System.Windows.Forms.SplitContainer
    Friend WithEvents toolbuttonBooksSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbuttonRemoveBooks As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents toolstripAvailable As System.Windows.Forms.ToolStrip
    Friend WithEvents toolbuttonSysBooks As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbuttonUserBooks As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbuttonAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownButton3 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbuttonModify As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ImageListLargeAvail As System.Windows.Forms.ImageList
    Friend WithEvents ImageListSmallAvail As System.Windows.Forms.ImageList
    Friend WithEvents toolbuttonBooksSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbuttonUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbuttonDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents Errors As GCA5.usrErrorLister
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbuttonRenameLibrary As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbuttonDuplicate As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbuttonChangeUserFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
End Class
