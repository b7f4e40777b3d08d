' A panel that shows one character's basic details: editable text fields, read-only derived values
' (TL, swing and thrust damage, speed, dodge, lift), a transform selector, and in-play and metric
' checkboxes. Assigning Character calls Rebuild, which finds the Metric trait, rebuilds the sorted
' transform names, and then calls AdjustLayout to fill and size the controls. PlaceControls stacks
' the controls vertically and computes the height that AdjustLayout applies, and Paint draws the
' title bar and pushes the colour profile onto the child controls. Edits go back to the character
' through the Validated handlers and through UpdateData when the panel loses focus. The Loading
' and Refreshing flags stop handlers from writing programmatic changes back to the character.
Imports GCA5Engine

''' <summary>
''' Represents the panel in a character sheet displaying basic information about a character.
''' </summary>
Public Class BoxGeneralInfo
    ''' <summary>
    ''' Sets Title before the designer code runs, so the title is already in place when the panel
    ''' first paints.
    ''' </summary>
    Public Sub New()
        Title = "General Information"

        InitializeComponent()
        ' Painting uses this default profile until a character is assigned; the Character setter
        ' then replaces it with the configured character-form colours.
        MyColorProfile = New BoxSettingsForm
    End Sub

    ''' <summary>
    ''' Fired when the design of the character is updated, such as when the selected transform is changed.
    ''' </summary>
    Public Event TransformChanged(ByVal sender As Object)

    ''' <summary>
    ''' The text drawn in the title bar by Paint.
    ''' </summary>
    Public Property Title As String
    Private MyColorProfile As BoxSettingsForm = New BoxSettingsForm
    Private MyChar As GCACharacter = Nothing
    ''' <summary>
    ''' AdjustLayout sets maxWidth from Width, and Paint sizes the title bar from it; PlaceControls
    ''' computes maxHeight, and AdjustLayout applies it as the control's height.
    ''' </summary>
    Private maxWidth As Integer = 0
    Private maxHeight As Integer = 0
    ''' <summary>
    ''' These are field initialisers, so they read Padding when the instance is created, before the
    ''' constructor body and InitializeComponent run.
    ''' </summary>
    Private MarginLeft As Integer = Padding.Left
    Private MarginTop As Integer = Padding.Top
    Private MarginRight As Integer = Padding.Right
    Private MarginBottom As Integer = Padding.Bottom
    ''' <summary>
    ''' Height of the title bar, taken from a text measurement in AdjustLayout and never less than
    ''' 17; PlaceControls also uses it to offset pnlInfo below the title.
    ''' </summary>
    Private LineHeight As Integer = 0

    ''' <summary>
    ''' Loading is true only while the Character setter rebuilds the panel, and every Validated
    ''' handler does nothing while it is set.
    ''' </summary>
    Private Loading As Boolean = False
    ''' <summary>
    ''' Refreshing is true while AdjustLayout fills the transform combo and the two checkboxes, so
    ''' their change handlers do not write those programmatic values back to the character.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' MyActiveTransform holds the selected transform name, or AllUnassignedItemsText when none is
    ''' selected; AdjustLayout compares it case-insensitively to choose the combo index.
    ''' </summary>
    Private MyActiveTransform As String = ""
    ''' <summary>
    ''' The loops index this list from 1, which lines list item c up with combo item c because combo
    ''' item 0 is the unassigned entry.
    ''' </summary>
    Private MyTransformsList As New SortedStringCollection
    ''' <summary>
    ''' The character's "Metric" trait, or Nothing when the character has none; in that case
    ''' AdjustLayout disables the metric checkbox.
    ''' </summary>
    Private MetricStat As GCATrait

    ''' <summary>
    ''' Data object to be displayed in this box.
    ''' </summary>
    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            ' Loading stays set for the whole rebuild, so filling the text boxes cannot be
            ' mistaken for user edits.
            Loading = True
            MyChar = value
            ' Each new character picks up the current configured character-form colours.
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
            Rebuild()
            Loading = False
        End Set
    End Property

    ''' <summary>
    ''' Ctrl+V, Ctrl+C, Ctrl+X and Ctrl+Z are marked as input keys so the text box itself handles
    ''' paste, copy, cut and undo; every other key is left as a non-input key.
    ''' </summary>
    Private Sub TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles dataName.PreviewKeyDown, dataPlayer.PreviewKeyDown, dataCampaign.PreviewKeyDown, dataRace.PreviewKeyDown, dataHeight.PreviewKeyDown, dataWeight.PreviewKeyDown, dataAge.PreviewKeyDown, dataAppearance.PreviewKeyDown
        e.IsInputKey = False
        Select Case e.KeyCode
            Case Keys.V, Keys.C, Keys.X, Keys.Z
                If e.Control Then
                    e.IsInputKey = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Copies all eight fields to the character when focus leaves the panel, which also catches
    ''' text that was never validated.
    ''' </summary>
    Private Sub usrGeneralInfo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        UpdateData()
    End Sub

    ''' <summary>
    ''' pnlDamage's height is part of the pnlInfo height that PlaceControls computes, so a size
    ''' change there needs a new layout.
    ''' </summary>
    Private Sub pnlDamage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlDamage.SizeChanged
        PlaceControls()
    End Sub

    ''' <summary>
    ''' All eight Validated handlers follow this pattern: clean and trim the text, write it back
    ''' into the box so the display matches what is stored, then assign it to the character.
    ''' </summary>
    Private Sub dataName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataName.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataName.Text
        dataName.Text = CleanUpText(str).Trim
        MyChar.Name = dataName.Text
    End Sub

    Private Sub dataPlayer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataPlayer.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataPlayer.Text
        dataPlayer.Text = CleanUpText(str).Trim
        MyChar.Player = dataPlayer.Text
    End Sub

    Private Sub dataCampaign_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataCampaign.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataCampaign.Text
        dataCampaign.Text = CleanUpText(str).Trim
        MyChar.CampaignName = dataCampaign.Text
    End Sub

    ''' <summary>
    ''' Height is stored exactly as the cleaned text; no number is parsed here.
    ''' </summary>
    Private Sub dataHeight_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataHeight.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataHeight.Text
        dataHeight.Text = CleanUpText(str).Trim
        MyChar.Height = dataHeight.Text
    End Sub

    Private Sub dataAge_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataAge.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataAge.Text
        dataAge.Text = CleanUpText(str).Trim
        MyChar.Age = dataAge.Text
    End Sub

    Private Sub dataAppearance_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataAppearance.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataAppearance.Text
        dataAppearance.Text = CleanUpText(str).Trim
        MyChar.Appearance = dataAppearance.Text
    End Sub

    Private Sub dataRace_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRace.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataRace.Text
        dataRace.Text = CleanUpText(str).Trim
        MyChar.Race = dataRace.Text
    End Sub

    Private Sub dataWeight_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataWeight.Validated
        If Loading Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim str As String = dataWeight.Text
        dataWeight.Text = CleanUpText(str).Trim
        MyChar.Weight = dataWeight.Text
    End Sub

    ''' <summary>
    ''' Updated is called after the change so other views of the character can react.
    ''' </summary>
    Private Sub chkCharInPlay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCharInPlay.CheckedChanged
        If Refreshing Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        If chkCharInPlay.Checked Then
            MyChar.InPlay = True
        Else
            MyChar.InPlay = False
        End If
        MyChar.Updated()
    End Sub

    ''' <summary>
    ''' The metric setting lives in a trait score: 1.0 when checked and 0.0 when unchecked.
    ''' AdjustLayout treats only an exact 1.0 as checked.
    ''' </summary>
    Private Sub chkMetric_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMetric.CheckedChanged
        If Refreshing Then Exit Sub
        If MetricStat Is Nothing Then Exit Sub

        If chkMetric.Checked Then
            MetricStat.SetScoreTo(1.0)
        Else
            MetricStat.SetScoreTo(0.0)
        End If
        MyChar.Updated()
    End Sub

    ''' <summary>
    ''' Resize and Load both run the full AdjustLayout, which repopulates the values as well as
    ''' resizing the fields.
    ''' </summary>
    Private Sub usrGeneralInfo_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        AdjustLayout()
    End Sub

    Private Sub usrGeneralInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Every layout pass restacks the controls vertically.
    ''' </summary>
    Private Sub usrGeneralInfo_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        PlaceControls()
    End Sub

    ''' <summary>
    ''' SelectedIndex is -1 when nothing is selected; ChangeTransform ignores that value.
    ''' </summary>
    Private Sub cmbTransforms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTransforms.SelectedIndexChanged
        If Refreshing Then Exit Sub
        If MyChar Is Nothing Then Exit Sub
        ChangeTransform(cmbTransforms.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Each paint clears to the background colour and draws the title bar, then re-applies the
    ''' colour profile to the labels, fields and sub-blocks, so any Invalidate also recolours the
    ''' children.
    ''' </summary>
    Private Sub usrGeneralInfo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim formatter As New Drawing.StringFormat
        Dim aBrush As Brush
        Dim aPen As Pen
        Dim location As Point
        Dim rect As RectangleF
        Dim g As Graphics
        Dim boxsize As SizeF
        Dim ypos As Integer = 0

        formatter.Alignment = StringAlignment.Near
        formatter.LineAlignment = StringAlignment.Center
        formatter.FormatFlags = StringFormatFlags.NoWrap

        ' Falls back to a default profile if the field has been set to Nothing.
        If MyColorProfile Is Nothing Then MyColorProfile = New BoxSettingsForm

        g = e.Graphics
        g.Clear(MyColorProfile.BackColor)
        pnlInfo.BackColor = MyColorProfile.BackColor

        ypos = MarginTop

        'draw a rectangle for the Title Region
        aBrush = New SolidBrush(MyColorProfile.TitleBackColor)
        aPen = New Pen(MyColorProfile.TitleBorderColor)
        location = New Point(MarginLeft, ypos)
        ' The bar excludes both side margins. For example, with maxWidth 300 and margins of 3 it
        ' is 294 wide, while the text rectangle below excludes only the left margin and is 297
        ' wide.
        boxsize = New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        rect = New RectangleF(location, boxsize)
        g.FillRectangle(aBrush, rect)
        g.DrawRectangle(aPen, MarginLeft, ypos, boxsize.Width, boxsize.Height)

        'write Title of box
        location = New Point(MarginLeft, ypos)
        boxsize = New SizeF(maxWidth - MarginLeft, LineHeight)
        rect = New RectangleF(location, boxsize)
        aBrush.Dispose()
        aBrush = New SolidBrush(MyColorProfile.TitleForeColor)
        ' The title uses a bold font one point larger than the control font; it is disposed with
        ' the brush and pen below.
        Dim boldFont As Font = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)
        g.DrawString(Title, boldFont, aBrush, rect, formatter)

        ypos += LineHeight + Padding.Bottom + Padding.Top + 1

        aBrush.Dispose()
        aPen.Dispose()
        boldFont.Dispose()
        formatter.Dispose()

        ' Prompt labels take PromptForeColor, and the text boxes take the field back and fore
        ' colours.
        lblName.ForeColor = MyColorProfile.PromptForeColor
        lblPlayer.ForeColor = MyColorProfile.PromptForeColor
        lblCampaign.ForeColor = MyColorProfile.PromptForeColor
        lblRace.ForeColor = MyColorProfile.PromptForeColor
        lblHeight.ForeColor = MyColorProfile.PromptForeColor
        lblWeight.ForeColor = MyColorProfile.PromptForeColor
        lblAge.ForeColor = MyColorProfile.PromptForeColor
        lblAppearance.ForeColor = MyColorProfile.PromptForeColor

        dataName.BackColor = MyColorProfile.FieldBackColor
        dataPlayer.BackColor = MyColorProfile.FieldBackColor
        dataCampaign.BackColor = MyColorProfile.FieldBackColor
        dataRace.BackColor = MyColorProfile.FieldBackColor
        dataHeight.BackColor = MyColorProfile.FieldBackColor
        dataWeight.BackColor = MyColorProfile.FieldBackColor
        dataAge.BackColor = MyColorProfile.FieldBackColor
        dataAppearance.BackColor = MyColorProfile.FieldBackColor
        dataName.ForeColor = MyColorProfile.FieldForeColor
        dataPlayer.ForeColor = MyColorProfile.FieldForeColor
        dataCampaign.ForeColor = MyColorProfile.FieldForeColor
        dataRace.ForeColor = MyColorProfile.FieldForeColor
        dataHeight.ForeColor = MyColorProfile.FieldForeColor
        dataWeight.ForeColor = MyColorProfile.FieldForeColor
        dataAge.ForeColor = MyColorProfile.FieldForeColor
        dataAppearance.ForeColor = MyColorProfile.FieldForeColor

        ' The five sub-blocks share the sub-header colours and use the panel background colour for
        ' their content.
        blockTL.BoxColor = MyColorProfile.SubHeaderBorderColor
        blockTL.TitleBackColor = MyColorProfile.SubHeaderBackColor
        blockTL.TitleForeColor = MyColorProfile.SubHeaderForeColor
        blockTL.ContentBackColor = MyColorProfile.BackColor

        blockSpeed.BoxColor = MyColorProfile.SubHeaderBorderColor
        blockSpeed.TitleBackColor = MyColorProfile.SubHeaderBackColor
        blockSpeed.TitleForeColor = MyColorProfile.SubHeaderForeColor
        blockSpeed.ContentBackColor = MyColorProfile.BackColor

        blockDodge.BoxColor = MyColorProfile.SubHeaderBorderColor
        blockDodge.TitleBackColor = MyColorProfile.SubHeaderBackColor
        blockDodge.TitleForeColor = MyColorProfile.SubHeaderForeColor
        blockDodge.ContentBackColor = MyColorProfile.BackColor

        blockThrust.BoxColor = MyColorProfile.SubHeaderBorderColor
        blockThrust.TitleBackColor = MyColorProfile.SubHeaderBackColor
        blockThrust.TitleForeColor = MyColorProfile.SubHeaderForeColor
        blockThrust.ContentBackColor = MyColorProfile.BackColor

        blockSwing.BoxColor = MyColorProfile.SubHeaderBorderColor
        blockSwing.TitleBackColor = MyColorProfile.SubHeaderBackColor
        blockSwing.TitleForeColor = MyColorProfile.SubHeaderForeColor
        blockSwing.ContentBackColor = MyColorProfile.BackColor
    End Sub


    ''' <summary>
    ''' Recomputes the title height, fills every field from the character (or placeholders when
    ''' there is none), repopulates the transform combo and checkboxes, sets the control height from
    ''' PlaceControls' maxHeight, and widens the fields to the available width.
    ''' </summary>
    Private Sub AdjustLayout()
        Dim g As Graphics
        Dim nspw As Integer = 0
        Dim tempstr As String = ""
        Dim SwYouHave As GCATrait
        Dim haveSpw As Boolean = False
        Dim LiftYouHave As GCATrait
        Dim havePhy As Boolean = False

        SwYouHave = Nothing
        haveSpw = False
        LiftYouHave = Nothing
        havePhy = False

        If MyChar IsNot Nothing Then
            ' "Super-Effort Striking ST" is checked first and "Super-Effort ST" only if the first
            ' is absent or hidden; a trait counts only when its "hide" tag is empty.
            SwYouHave = MyChar.ItemByNameAndExt("Super-Effort Striking ST", 1, 0)
            If SwYouHave Is Nothing Then
            Else
                If SwYouHave.TagItem("hide") = "" Then
                    haveSpw = True
                End If
            End If
            If haveSpw = False Then
                SwYouHave = MyChar.ItemByNameAndExt("Super-Effort ST", 1, 0)
                If SwYouHave Is Nothing Then
                Else
                    If SwYouHave.TagItem("hide") = "" Then
                        haveSpw = True
                    End If
                End If
            End If
            ' The lift trait follows the same "hide" tag rule.
            LiftYouHave = MyChar.ItemByNameAndExt("Super-Effort Basic Lift", 1, 0)
            If LiftYouHave Is Nothing Then
            Else
                If LiftYouHave.TagItem("hide") = "" Then
                    havePhy = True
                End If
            End If
        End If

        ' If combo visibility no longer matches whether the character has transforms,
        ' PlaceControls runs again so that the row is shown or hidden before the height is used.
        If MyChar IsNot Nothing Then
            If MyChar.Transforms.Count > 0 AndAlso cmbTransforms.Visible = False Then
                PlaceControls()
            ElseIf MyChar.Transforms.Count = 0 AndAlso cmbTransforms.Visible = True Then
                PlaceControls()
            End If
        End If

        g = CreateGraphics()
        Dim formatter As New Drawing.StringFormat
        Dim boxsize As SizeF

        formatter.Alignment = StringAlignment.Near
        formatter.LineAlignment = StringAlignment.Far
        formatter.FormatFlags = StringFormatFlags.NoWrap

        ' The title is measured in the regular control font even though Paint draws it bold. A
        ' measured height of 13.6 rounds to 14 and is then raised to the minimum of 17.
        maxWidth = Width
        boxsize = g.MeasureString("General Information", Font, maxWidth, formatter)
        LineHeight = CInt(boxsize.Height)
        If LineHeight < 17 Then LineHeight = 17

        SuspendLayout()

        ' With no character, the panel is disabled and shows placeholder prompts.
        If MyChar Is Nothing Then
            pnlInfo.Enabled = False
            dataName.Text = "Your Character's Name Here"
            dataPlayer.Text = "Your Name Here"
            dataCampaign.Text = "Your Campaign's Name Here"
            dataRace.Text = "Your Character's Race Here"
            dataHeight.Text = "Your Character's Height Here"
            dataWeight.Text = "Your Character's Weight Here"
            dataAge.Text = "Your Character's Age Here"
            dataAppearance.Text = "A short description of your character's appearance."
        Else
            pnlInfo.Enabled = True
            dataName.Text = MyChar.Name
            dataPlayer.Text = MyChar.Player
            dataCampaign.Text = MyChar.CampaignName
            dataRace.Text = MyChar.Race
            dataHeight.Text = MyChar.Height
            dataWeight.Text = MyChar.Weight
            dataAge.Text = MyChar.Age
            dataAppearance.Text = MyChar.Appearance

            lblTL.Text = MyChar.TL
            tempstr = MyChar.BaseSW
            ' Swing shows the base value, then " / " and the value ReturnSwFromScore gives for the
            ' super-effort score, but only when that trait counts and its score is positive.
            ' Thrust below works the same way.
            If haveSpw AndAlso SwYouHave IsNot Nothing AndAlso SwYouHave.Score > 0 Then
                tempstr &= " / " & MyChar.ReturnSwFromScore(SwYouHave.Score)
            End If
            lblSwing.Text = tempstr
            tempstr = MyChar.BaseTH
            If haveSpw AndAlso SwYouHave IsNot Nothing AndAlso SwYouHave.Score > 0 Then
                tempstr &= " / " & MyChar.ReturnThrFromScore(SwYouHave.Score)
            End If
            lblThrust.Text = tempstr
            ' A position greater than 0 counts as found, and that position indexes Items directly;
            ' any other result shows "unknown".
            nspw = MyChar.ItemPositionByNameAndExt("Basic Speed", 1, 0)
            If nspw > 0 Then
                lblSpeed.Text = CStr(MyChar.Items(nspw).Score)
            Else
                lblSpeed.Text = "unknown"
            End If
            nspw = MyChar.ItemPositionByNameAndExt("Dodge", 1, 0)
            If nspw > 0 Then
                lblDodge.Text = CStr(MyChar.Items(nspw).Score)
            Else
                lblDodge.Text = "unknown"
            End If
            tempstr = ""
            Dim unitname As String = ""
            nspw = MyChar.ItemPositionByNameAndExt("Basic Lift", 1, 0)
            ' The unit label follows the character's IsMetric flag.
            If MyChar.IsMetric Then
                unitname = "kg"
            Else
                unitname = "lb"
            End If
            If nspw > 0 Then
                tempstr = ToStringMegaValue(MyChar.Items(nspw).Score) & " " & unitname
            Else
                tempstr = "unknown"
            End If
            If havePhy AndAlso LiftYouHave IsNot Nothing Then
                Dim modLift As Double = LiftYouHave.Score
                Dim newunitname As String = unitname

                ' modLift and newunitname start as the unscaled score and unit before they are
                ' passed to GetScaledValues. The scaled part is appended only for a positive
                ' score.
                GetScaledValues(LiftYouHave.Score, unitname, modLift, newunitname)
                If LiftYouHave.Score > 0 Then
                    tempstr &= " / " & ToStringMegaValue(modLift) & " " & newunitname
                End If
            End If
            lblLift.Text = tempstr

            ' populate transforms
            Dim selindex As Integer = 0
            Dim c As Integer

            ' Refreshing covers the combo and both checkboxes, and is cleared only after the
            ' metric checkbox is set.
            Refreshing = True
            cmbTransforms.BeginUpdate()
            cmbTransforms.Items.Clear()
            ' Combo item 0 is always the unassigned entry. selindex stays 0 when no transform name
            ' matches MyActiveTransform.
            cmbTransforms.Items.Add(AllUnassignedItemsText)
            For c = 1 To MyTransformsList.Count
                cmbTransforms.Items.Add(MyTransformsList(c))
                If MyTransformsList(c).ToLower = MyActiveTransform.ToLower Then selindex = c
            Next
            cmbTransforms.SelectedIndex = selindex
            cmbTransforms.EndUpdate()

            If MyChar.InPlay Then chkCharInPlay.Checked = True Else chkCharInPlay.Checked = False

            'metric? do we have a metric trait?
            If MetricStat IsNot Nothing Then
                chkMetric.Enabled = True
                ' The box is checked only for an exact score of 1.0; any other value, such as 0.5,
                ' leaves it unchecked.
                If MetricStat.Score = 1.0 Then
                    chkMetric.Checked = True
                Else
                    chkMetric.Checked = False
                End If
            Else
                chkMetric.Enabled = False
            End If
            Refreshing = False
        End If

        'remember to keep the above and below consistent
        Size = New Size(Width, maxHeight)

        ' The fields fill the space to the right of dataName's left edge, less twice its right
        ' margin and the panel's right margin. For example, 400 - 90 - 2*3 - 3 = 301.
        Dim atWidth As Integer = maxWidth - dataName.Left() - (dataName.Margin.Right * 2) - pnlInfo.Margin.Right
        dataName.Width = atWidth
        dataPlayer.Width() = atWidth
        dataCampaign.Width = atWidth
        dataRace.Width = atWidth
        cmbTransforms.Width = atWidth
        dataHeight.Width() = atWidth
        dataWeight.Width() = atWidth
        dataAge.Width() = atWidth
        dataAppearance.Width() = atWidth

        g.Dispose()
        ResumeLayout()
    End Sub


    ''' <summary>
    ''' Stacks the fields in a column below Race, inserting the transform row only when the
    ''' character has transforms. Each label sits 2 pixels below its field (3 for the combo label).
    ''' The resulting height is saved in maxHeight.
    ''' </summary>
    Private Sub PlaceControls()
        Dim m As Integer = 0

        ' pnlInfo begins 5 pixels below the title line; with LineHeight 17 its top is 22.
        pnlInfo.Location = New Point(0, LineHeight + 5)
        pnlInfo.Width = ClientSize.Width

        dataAppearance.Top = dataAppearance.Margin.Top + dataRace.Bottom + dataRace.Margin.Bottom
        lblAppearance.Top = dataAppearance.Top + 2

        ' The transform row starts hidden and is shown only for a character with at least one
        ' transform; Appearance then moves below the combo.
        cmbTransforms.Visible = False
        lblTransform.Visible = False
        If MyChar Is Nothing Then
        ElseIf MyChar.Transforms.Count > 0 Then
            cmbTransforms.Visible = True
            lblTransform.Visible = True
            cmbTransforms.Top = cmbTransforms.Margin.Top + dataRace.Bottom + dataRace.Margin.Bottom
            lblTransform.Top = cmbTransforms.Top + 3
            dataAppearance.Top = dataAppearance.Margin.Top + cmbTransforms.Bottom + cmbTransforms.Margin.Bottom
            lblAppearance.Top = dataAppearance.Top + 2
        End If

        dataHeight.Top = dataHeight.Margin.Top + dataAppearance.Bottom + dataAppearance.Margin.Bottom
        dataWeight.Top = dataWeight.Margin.Top + dataHeight.Bottom + dataHeight.Margin.Bottom
        dataAge.Top = dataAge.Margin.Top + dataWeight.Bottom + dataWeight.Margin.Bottom

        lblHeight.Top = dataHeight.Top + 2
        lblWeight.Top = dataWeight.Top + 2
        lblAge.Top = dataAge.Top + 2

        m = dataAge.Bottom + dataAge.Margin.Bottom
        chkCharInPlay.Top = m + (chkCharInPlay.Margin.Top * 2)
        ' The metric checkbox shares the in-play checkbox's row.
        chkMetric.Top = chkCharInPlay.Top

        m = chkCharInPlay.Bottom
        ' The panel must hold the checkbox row plus pnlMisc and pnlDamage, with 6 pixels to spare.
        ' For example, if the checkbox bottom is 200, pnlMisc is 40 and pnlDamage is 60, the
        ' height is 306.
        pnlInfo.Height = m + pnlMisc.Height + pnlDamage.Height + 6
        maxHeight = Padding.Bottom + Padding.Top + pnlInfo.Height + pnlInfo.Top
    End Sub

    ''' <summary>
    ''' Copies the fields as they are, without the cleanup and trimming that the Validated handlers
    ''' apply.
    ''' </summary>
    Private Sub UpdateData()
        If MyChar Is Nothing Then Return
        MyChar.Name = dataName.Text
        MyChar.Player = dataPlayer.Text
        MyChar.CampaignName = dataCampaign.Text
        MyChar.Race = dataRace.Text
        MyChar.Height = dataHeight.Text
        MyChar.Weight = dataWeight.Text
        MyChar.Age = dataAge.Text
        MyChar.Appearance = dataAppearance.Text
    End Sub

    ''' <summary>
    ''' The transform name is read from the combo's current selection, so index 0 passes the
    ''' unassigned text itself. A wait cursor is shown on the main form while the character switches
    ''' transform.
    ''' </summary>
    Private Sub ChangeTransform(ByVal NewIndex As Integer)
        If NewIndex < 0 Then Return
        If MyChar Is Nothing Then Return

        My.Forms.frmMain.Cursor = Cursors.WaitCursor
        MyChar.SetCurrentTransform(CStr(cmbTransforms.Items(cmbTransforms.SelectedIndex)))
        If NewIndex = 0 Then
            MyActiveTransform = AllUnassignedItemsText
        Else
            MyActiveTransform = MyTransformsList(NewIndex)
        End If

        My.Forms.frmMain.Cursor = Cursors.Default
        ' The character is notified before TransformChanged is raised, so listeners see the
        ' updated character.
        MyChar.Updated()
        RaiseEvent TransformChanged(Me)

    End Sub

    ''' <summary>
    ''' The list is replaced even when there is no character, so names from a previous character do
    ''' not remain. Each name is added as both key and value.
    ''' </summary>
    Private Sub CreateMyTransforms()
        MyTransformsList = New SortedStringCollection

        If MyChar Is Nothing Then Exit Sub

        Dim c As Integer

        For c = 1 To MyChar.Transforms.Count
            MyTransformsList.Add(MyChar.Transforms(c).Name, MyChar.Transforms(c).Name)
        Next

        MyActiveTransform = MyChar.CurrentTransform
        ' An empty CurrentTransform is shown as the unassigned entry.
        If MyActiveTransform = "" Then MyActiveTransform = AllUnassignedItemsText
    End Sub

    ''' <summary>
    ''' MetricStat and the transform list must be ready before AdjustLayout, which reads them to
    ''' fill the checkbox and combo; Invalidate then repaints the title and colours.
    ''' </summary>
    Public Sub Rebuild()
        MetricStat = Nothing
        If MyChar IsNot Nothing Then
            MetricStat = MyChar.ItemByNameAndExt("Metric", 1, 0)
        End If
        CreateMyTransforms()

        AdjustLayout()
        Invalidate()
    End Sub

    Public Sub UpdateYourDirtyItems()
        Rebuild()
    End Sub

    ''' <summary>
    ''' Only reloads the profile and repaints; Paint then pushes the new colours onto the child
    ''' controls.
    ''' </summary>
    Public Sub RefreshColors()
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
        Invalidate()
    End Sub
End Class
