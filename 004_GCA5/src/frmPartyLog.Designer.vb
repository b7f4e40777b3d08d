<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartyLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartyLog))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rtfNotes = New MiserSimpleRTFEditor()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtMoney = New System.Windows.Forms.TextBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCampaignDate = New System.Windows.Forms.TextBox()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.txtPoints = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MiserAutoHeightLabel1 = New MiserAutoHeightLabel()
        Me.warnSaved = New MiserWarningLabel()
        Me.warnNotSaved = New MiserWarningLabel()
        Me.Errors = New usrErrorLister()
        Me.blockExplainer = New MiserOptionsBlock()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.blockExplainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox2.Controls.Add(Me.rtfNotes)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtMoney)
        Me.GroupBox2.Controls.Add(Me.btnNew)
        Me.GroupBox2.Controls.Add(Me.btnAdd)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtCampaignDate)
        Me.GroupBox2.Controls.Add(Me.txtCaption)
        Me.GroupBox2.Controls.Add(Me.txtDate)
        Me.GroupBox2.Controls.Add(Me.txtPoints)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 231)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(378, 245)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Log Entry"
        '
        'rtfNotes
        '
        Me.rtfNotes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfNotes.Location = New System.Drawing.Point(6, 113)
        Me.rtfNotes.Name = "rtfNotes"
        Me.rtfNotes.RTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 Microso" & _
            "ft Sans Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rtfNotes.ShowToolbar = True
        Me.rtfNotes.Size = New System.Drawing.Size(366, 95)
        Me.rtfNotes.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(310, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Money"
        '
        'txtMoney
        '
        Me.txtMoney.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMoney.Location = New System.Drawing.Point(313, 74)
        Me.txtMoney.Name = "txtMoney"
        Me.txtMoney.Size = New System.Drawing.Size(59, 20)
        Me.txtMoney.TabIndex = 9
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Image = My.Resources.Resources.alpha_16_document_new
        Me.btnNew.Location = New System.Drawing.Point(6, 214)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(97, 25)
        Me.btnNew.TabIndex = 12
        Me.btnNew.Text = "&New Entry"
        Me.btnNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Image = My.Resources.Resources.Document_Add
        Me.btnAdd.Location = New System.Drawing.Point(275, 214)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(97, 25)
        Me.btnAdd.TabIndex = 13
        Me.btnAdd.Text = "&Post Entry"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Notes"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Caption"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(245, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Points"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(90, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Campaign Date"
        '
        'txtCampaignDate
        '
        Me.txtCampaignDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCampaignDate.Location = New System.Drawing.Point(93, 74)
        Me.txtCampaignDate.Name = "txtCampaignDate"
        Me.txtCampaignDate.Size = New System.Drawing.Size(149, 20)
        Me.txtCampaignDate.TabIndex = 7
        '
        'txtCaption
        '
        Me.txtCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCaption.Location = New System.Drawing.Point(6, 35)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(366, 20)
        Me.txtCaption.TabIndex = 1
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(6, 74)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(81, 20)
        Me.txtDate.TabIndex = 6
        '
        'txtPoints
        '
        Me.txtPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPoints.Location = New System.Drawing.Point(248, 74)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(59, 20)
        Me.txtPoints.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Date"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(321, 588)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&Close"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.MiserAutoHeightLabel1)
        Me.Panel1.Controls.Add(Me.warnSaved)
        Me.Panel1.Controls.Add(Me.warnNotSaved)
        Me.Panel1.Controls.Add(Me.Errors)
        Me.Panel1.Controls.Add(Me.blockExplainer)
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(384, 570)
        Me.Panel1.TabIndex = 0
        '
        'MiserAutoHeightLabel1
        '
        Me.MiserAutoHeightLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiserAutoHeightLabel1.Location = New System.Drawing.Point(3, 196)
        Me.MiserAutoHeightLabel1.Name = "MiserAutoHeightLabel1"
        Me.MiserAutoHeightLabel1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.MiserAutoHeightLabel1.Size = New System.Drawing.Size(378, 35)
        Me.MiserAutoHeightLabel1.TabIndex = 1
        Me.MiserAutoHeightLabel1.TabStop = False
        Me.MiserAutoHeightLabel1.Text = "When you click the Post Entry button, the Log Entry you have created will be post" & _
            "ed to the Campaign Log for every currently loaded character."
        '
        'warnSaved
        '
        Me.warnSaved.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.warnSaved.Image = My.Resources.Resources.alpha_24_tick
        Me.warnSaved.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.warnSaved.Location = New System.Drawing.Point(3, 476)
        Me.warnSaved.Name = "warnSaved"
        Me.warnSaved.ScaleImage = False
        Me.warnSaved.Size = New System.Drawing.Size(378, 24)
        Me.warnSaved.TabIndex = 3
        Me.warnSaved.TabStop = False
        Me.warnSaved.Text = "Entry saved to all characters."
        '
        'warnNotSaved
        '
        Me.warnNotSaved.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.warnNotSaved.Image = My.Resources.Resources.alpha_24_cross
        Me.warnNotSaved.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.warnNotSaved.Location = New System.Drawing.Point(3, 500)
        Me.warnNotSaved.Name = "warnNotSaved"
        Me.warnNotSaved.ScaleImage = False
        Me.warnNotSaved.Size = New System.Drawing.Size(378, 24)
        Me.warnNotSaved.TabIndex = 4
        Me.warnNotSaved.TabStop = False
        Me.warnNotSaved.Text = "Entry not posted / Changes not saved."
        '
        'Errors
        '
        Me.Errors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Errors.Location = New System.Drawing.Point(3, 524)
        Me.Errors.Name = "Errors"
        Me.Errors.Size = New System.Drawing.Size(378, 43)
        Me.Errors.TabIndex = 5
        Me.Errors.Visible = False
        '
        'blockExplainer
        '
        Me.blockExplainer.BackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.BoxColor = System.Drawing.Color.Green
        Me.blockExplainer.ContentBackColor = System.Drawing.Color.Honeydew
        Me.blockExplainer.Controls.Add(Me.Label1)
        Me.blockExplainer.Controls.Add(Me.Label6)
        Me.blockExplainer.Controls.Add(Me.Label7)
        Me.blockExplainer.Controls.Add(Me.Label8)
        Me.blockExplainer.Controls.Add(Me.CheckBox2)
        Me.blockExplainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.blockExplainer.ForeColor = System.Drawing.Color.Black
        Me.blockExplainer.Image = Nothing
        Me.blockExplainer.ImageAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.blockExplainer.Location = New System.Drawing.Point(3, 3)
        Me.blockExplainer.Name = "blockExplainer"
        Me.blockExplainer.Prompt = ""
        Me.blockExplainer.PromptBackColor = System.Drawing.Color.WhiteSmoke
        Me.blockExplainer.PromptForeColor = System.Drawing.Color.Black
        Me.blockExplainer.ScaleImage = False
        Me.blockExplainer.ShowImage = False
        Me.blockExplainer.Size = New System.Drawing.Size(378, 193)
        Me.blockExplainer.SubduedTitle = True
        Me.blockExplainer.TabIndex = 0
        Me.blockExplainer.Title = "Using This Dialog"
        Me.blockExplainer.TitleBackColor = System.Drawing.Color.Green
        Me.blockExplainer.TitleForeColor = System.Drawing.Color.White
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label1.Location = New System.Drawing.Point(9, 20)
        Me.Label1.MaximumSize = New System.Drawing.Size(360, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(360, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label1.Size = New System.Drawing.Size(360, 32)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Create a common Campaign Log entry for all loaded characters at one time."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label6.Location = New System.Drawing.Point(9, 52)
        Me.Label6.MaximumSize = New System.Drawing.Size(360, 0)
        Me.Label6.MinimumSize = New System.Drawing.Size(360, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label6.Size = New System.Drawing.Size(360, 45)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label7.Location = New System.Drawing.Point(9, 97)
        Me.Label7.MaximumSize = New System.Drawing.Size(360, 0)
        Me.Label7.MinimumSize = New System.Drawing.Size(360, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label7.Size = New System.Drawing.Size(360, 32)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "To start a new entry, use the New Entry button. Remember, it will not be posted u" & _
            "ntil you click the Post Entry button."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label8.Location = New System.Drawing.Point(9, 129)
        Me.Label8.MaximumSize = New System.Drawing.Size(360, 0)
        Me.Label8.MinimumSize = New System.Drawing.Size(360, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label8.Size = New System.Drawing.Size(360, 32)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Once you click New Entry, or close this window, posted entries are final, and ca" & _
            "n only be changed on individual character Campaign Log windows."
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(9, 164)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.CheckBox2.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "Hide this message"
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'frmPartyLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(408, 623)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPartyLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Party Log Entry"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.blockExplainer.ResumeLayout(False)
        Me.blockExplainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCampaignDate As System.Windows.Forms.TextBox
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Errors As usrErrorLister
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MiserAutoHeightLabel1 As MiserAutoHeightLabel
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents warnSaved As MiserWarningLabel
    Friend WithEvents warnNotSaved As MiserWarningLabel
    Friend WithEvents blockExplainer As MiserOptionsBlock
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtMoney As System.Windows.Forms.TextBox
    Friend WithEvents rtfNotes As MiserSimpleRTFEditor
End Class
