<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrBookRef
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
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtOffset = New System.Windows.Forms.TextBox()
        Me.txtLastPage = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtNextPDF = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNextOffset = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnlPDF = New System.Windows.Forms.Panel()
        Me.btnBrowsePDF = New System.Windows.Forms.Button()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.txtPDF = New System.Windows.Forms.TextBox()
        Me.pnlLastPage = New System.Windows.Forms.Panel()
        Me.pnlNext = New System.Windows.Forms.Panel()
        Me.picNextPDFFound = New System.Windows.Forms.PictureBox()
        Me.btnBrowseNextPDF = New System.Windows.Forms.Button()
        Me.pnlBookHeader = New System.Windows.Forms.Panel()
        Me.lblBook = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.picPDFFound = New System.Windows.Forms.PictureBox()
        Me.pnlLink = New System.Windows.Forms.Panel()
        Me.lblLink = New System.Windows.Forms.Label()
        Me.lblLinkTitle = New System.Windows.Forms.Label()
        Me.pnlPDF.SuspendLayout()
        Me.pnlLastPage.SuspendLayout()
        Me.pnlNext.SuspendLayout()
        CType(Me.picNextPDFFound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBookHeader.SuspendLayout()
        CType(Me.picPDFFound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLink.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(3, 5)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "PDF"
        '
        'txtOffset
        '
        Me.txtOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOffset.Location = New System.Drawing.Point(464, 3)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(47, 20)
        Me.txtOffset.TabIndex = 4
        Me.txtOffset.Text = "1"
        '
        'txtLastPage
        '
        Me.txtLastPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLastPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLastPage.Location = New System.Drawing.Point(464, 3)
        Me.txtLastPage.Name = "txtLastPage"
        Me.txtLastPage.Size = New System.Drawing.Size(47, 20)
        Me.txtLastPage.TabIndex = 1
        Me.txtLastPage.Text = "336"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(398, 5)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Offset"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(398, 5)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Last Page"
        '
        'txtNextPDF
        '
        Me.txtNextPDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNextPDF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNextPDF.Location = New System.Drawing.Point(69, 3)
        Me.txtNextPDF.Name = "txtNextPDF"
        Me.txtNextPDF.ReadOnly = True
        Me.txtNextPDF.Size = New System.Drawing.Size(292, 20)
        Me.txtNextPDF.TabIndex = 1
        Me.txtNextPDF.Text = "%path%\Basic Set - Campaigns.pdf"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(398, 5)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Next Offset"
        '
        'txtNextOffset
        '
        Me.txtNextOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNextOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNextOffset.Location = New System.Drawing.Point(464, 3)
        Me.txtNextOffset.Name = "txtNextOffset"
        Me.txtNextOffset.Size = New System.Drawing.Size(47, 20)
        Me.txtNextOffset.TabIndex = 4
        Me.txtNextOffset.Text = "-335"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 5)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Next PDF"
        '
        'pnlPDF
        '
        Me.pnlPDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPDF.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPDF.Controls.Add(Me.btnBrowsePDF)
        Me.pnlPDF.Controls.Add(Me.btnMore)
        Me.pnlPDF.Controls.Add(Me.txtPDF)
        Me.pnlPDF.Controls.Add(Me.Label3)
        Me.pnlPDF.Controls.Add(Me.txtOffset)
        Me.pnlPDF.Controls.Add(Me.Label6)
        Me.pnlPDF.Location = New System.Drawing.Point(3, 32)
        Me.pnlPDF.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlPDF.Name = "pnlPDF"
        Me.pnlPDF.Size = New System.Drawing.Size(544, 26)
        Me.pnlPDF.TabIndex = 1
        '
        'btnBrowsePDF
        '
        Me.btnBrowsePDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowsePDF.Location = New System.Drawing.Point(367, 0)
        Me.btnBrowsePDF.Name = "btnBrowsePDF"
        Me.btnBrowsePDF.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowsePDF.TabIndex = 2
        Me.btnBrowsePDF.Text = "..."
        Me.btnBrowsePDF.UseVisualStyleBackColor = True
        '
        'btnMore
        '
        Me.btnMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMore.Image = My.Resources.Resources.alpha_16_indicate_sort_down_gray
        Me.btnMore.Location = New System.Drawing.Point(517, 0)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(24, 23)
        Me.btnMore.TabIndex = 5
        Me.btnMore.UseVisualStyleBackColor = True
        '
        'txtPDF
        '
        Me.txtPDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPDF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPDF.Location = New System.Drawing.Point(69, 3)
        Me.txtPDF.Name = "txtPDF"
        Me.txtPDF.ReadOnly = True
        Me.txtPDF.Size = New System.Drawing.Size(292, 20)
        Me.txtPDF.TabIndex = 1
        Me.txtPDF.Text = "%path%\Basic Set - Characters.pdf"
        '
        'pnlLastPage
        '
        Me.pnlLastPage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLastPage.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLastPage.Controls.Add(Me.txtLastPage)
        Me.pnlLastPage.Controls.Add(Me.Label4)
        Me.pnlLastPage.Location = New System.Drawing.Point(3, 58)
        Me.pnlLastPage.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLastPage.Name = "pnlLastPage"
        Me.pnlLastPage.Size = New System.Drawing.Size(544, 26)
        Me.pnlLastPage.TabIndex = 2
        Me.pnlLastPage.Visible = False
        '
        'pnlNext
        '
        Me.pnlNext.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNext.BackColor = System.Drawing.SystemColors.Window
        Me.pnlNext.Controls.Add(Me.picNextPDFFound)
        Me.pnlNext.Controls.Add(Me.btnBrowseNextPDF)
        Me.pnlNext.Controls.Add(Me.txtNextPDF)
        Me.pnlNext.Controls.Add(Me.txtNextOffset)
        Me.pnlNext.Controls.Add(Me.Label5)
        Me.pnlNext.Controls.Add(Me.Label7)
        Me.pnlNext.Location = New System.Drawing.Point(3, 84)
        Me.pnlNext.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlNext.Name = "pnlNext"
        Me.pnlNext.Size = New System.Drawing.Size(544, 29)
        Me.pnlNext.TabIndex = 3
        Me.pnlNext.Visible = False
        '
        'picNextPDFFound
        '
        Me.picNextPDFFound.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picNextPDFFound.Image = My.Resources.Resources.alpha_24_cross
        Me.picNextPDFFound.Location = New System.Drawing.Point(517, 1)
        Me.picNextPDFFound.Name = "picNextPDFFound"
        Me.picNextPDFFound.Size = New System.Drawing.Size(24, 24)
        Me.picNextPDFFound.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picNextPDFFound.TabIndex = 26
        Me.picNextPDFFound.TabStop = False
        '
        'btnBrowseNextPDF
        '
        Me.btnBrowseNextPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseNextPDF.Location = New System.Drawing.Point(367, 0)
        Me.btnBrowseNextPDF.Name = "btnBrowseNextPDF"
        Me.btnBrowseNextPDF.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowseNextPDF.TabIndex = 2
        Me.btnBrowseNextPDF.Text = "..."
        Me.btnBrowseNextPDF.UseVisualStyleBackColor = True
        '
        'pnlBookHeader
        '
        Me.pnlBookHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBookHeader.BackColor = System.Drawing.Color.MistyRose
        Me.pnlBookHeader.Controls.Add(Me.lblBook)
        Me.pnlBookHeader.Controls.Add(Me.lblCode)
        Me.pnlBookHeader.Controls.Add(Me.picPDFFound)
        Me.pnlBookHeader.ForeColor = System.Drawing.Color.Black
        Me.pnlBookHeader.Location = New System.Drawing.Point(3, 3)
        Me.pnlBookHeader.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBookHeader.Name = "pnlBookHeader"
        Me.pnlBookHeader.Size = New System.Drawing.Size(544, 29)
        Me.pnlBookHeader.TabIndex = 0
        '
        'lblBook
        '
        Me.lblBook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBook.Location = New System.Drawing.Point(0, 0)
        Me.lblBook.Name = "lblBook"
        Me.lblBook.Padding = New System.Windows.Forms.Padding(3)
        Me.lblBook.Size = New System.Drawing.Size(452, 29)
        Me.lblBook.TabIndex = 1
        Me.lblBook.Text = "GURPS Basic Set 4th Ed."
        Me.lblBook.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCode
        '
        Me.lblCode.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblCode.Location = New System.Drawing.Point(452, 0)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Padding = New System.Windows.Forms.Padding(3)
        Me.lblCode.Size = New System.Drawing.Size(65, 29)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "B"
        Me.lblCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picPDFFound
        '
        Me.picPDFFound.Dock = System.Windows.Forms.DockStyle.Right
        Me.picPDFFound.Image = My.Resources.Resources.alpha_24_cross
        Me.picPDFFound.Location = New System.Drawing.Point(517, 0)
        Me.picPDFFound.Name = "picPDFFound"
        Me.picPDFFound.Size = New System.Drawing.Size(27, 29)
        Me.picPDFFound.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picPDFFound.TabIndex = 1
        Me.picPDFFound.TabStop = False
        '
        'pnlLink
        '
        Me.pnlLink.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLink.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLink.Controls.Add(Me.lblLinkTitle)
        Me.pnlLink.Controls.Add(Me.lblLink)
        Me.pnlLink.Location = New System.Drawing.Point(3, 113)
        Me.pnlLink.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLink.Name = "pnlLink"
        Me.pnlLink.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlLink.Size = New System.Drawing.Size(544, 37)
        Me.pnlLink.TabIndex = 5
        Me.pnlLink.Visible = False
        '
        'lblLink
        '
        Me.lblLink.AutoSize = True
        Me.lblLink.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLink.Location = New System.Drawing.Point(3, 22)
        Me.lblLink.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblLink.Name = "lblLink"
        Me.lblLink.Size = New System.Drawing.Size(39, 13)
        Me.lblLink.TabIndex = 5
        Me.lblLink.Text = "Label1"
        '
        'lblLinkTitle
        '
        Me.lblLinkTitle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblLinkTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLinkTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblLinkTitle.Margin = New System.Windows.Forms.Padding(3)
        Me.lblLinkTitle.Name = "lblLinkTitle"
        Me.lblLinkTitle.Size = New System.Drawing.Size(538, 13)
        Me.lblLinkTitle.TabIndex = 6
        Me.lblLinkTitle.Text = "Visit the web page for this book:"
        '
        'usrBookRef
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.Controls.Add(Me.pnlLink)
        Me.Controls.Add(Me.pnlBookHeader)
        Me.Controls.Add(Me.pnlNext)
        Me.Controls.Add(Me.pnlLastPage)
        Me.Controls.Add(Me.pnlPDF)
        Me.Name = "usrBookRef"
        Me.Size = New System.Drawing.Size(550, 161)
        Me.pnlPDF.ResumeLayout(False)
        Me.pnlPDF.PerformLayout()
        Me.pnlLastPage.ResumeLayout(False)
        Me.pnlLastPage.PerformLayout()
        Me.pnlNext.ResumeLayout(False)
        Me.pnlNext.PerformLayout()
        CType(Me.picNextPDFFound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBookHeader.ResumeLayout(False)
        CType(Me.picPDFFound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLink.ResumeLayout(False)
        Me.pnlLink.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtOffset As System.Windows.Forms.TextBox
    Friend WithEvents txtLastPage As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtNextPDF As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNextOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents pnlPDF As System.Windows.Forms.Panel
    Friend WithEvents pnlLastPage As System.Windows.Forms.Panel
    Friend WithEvents pnlNext As System.Windows.Forms.Panel
    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents btnBrowsePDF As System.Windows.Forms.Button
    Friend WithEvents btnBrowseNextPDF As System.Windows.Forms.Button
    Friend WithEvents picNextPDFFound As System.Windows.Forms.PictureBox
    Friend WithEvents pnlBookHeader As System.Windows.Forms.Panel
    Friend WithEvents lblBook As System.Windows.Forms.Label
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents picPDFFound As System.Windows.Forms.PictureBox
    Friend WithEvents txtPDF As System.Windows.Forms.TextBox
    Friend WithEvents pnlLink As System.Windows.Forms.Panel
    Friend WithEvents lblLink As System.Windows.Forms.Label
    Friend WithEvents lblLinkTitle As System.Windows.Forms.Label

End Class
