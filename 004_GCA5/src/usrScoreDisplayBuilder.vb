' A user control that lets the user choose how a trait's score is displayed: either its plain
' score or a display formula built from front text, the score and back text. Assigning EditItem
' calls BuildDisplay, which reads the item's "displayscoreformula" tag into the radio buttons and
' checkbox. RefreshDisplay then writes the chosen mode back to the item's tags and Vars,
' recalculates the item and refreshes the labels and text boxes. The radio, checkbox and text-box
' handlers all update the mode flags and then call RefreshDisplay, so every edit is applied to the
' item straight away.
Imports GCA5Engine

Public Class usrScoreDisplayBuilder
    Private pItem As GCATrait
    Private vSpacer As Integer = 0
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' True when the formula is built from parts, false when the plain score is used; it controls
    ''' which branch RefreshDisplay takes.
    ''' </summary>
    Private BuildScore As Boolean = False
    ''' <summary>
    ''' Chooses whether the %value% placeholder goes into the built formula.
    ''' </summary>
    Private IncludeScore As Boolean = True
    ''' <summary>
    ''' Set only while BuildDisplay copies item state into the controls, so the CheckedChanged
    ''' handlers skip their work.
    ''' </summary>
    Private Loading As Boolean = False
    Public Property EditItem() As GCATrait
        Get
            Return pItem
        End Get
        Set(ByVal value As GCATrait)
            pItem = value
            BuildDisplay()
        End Set
    End Property
    Private Sub usrScoreDisplayBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Panel1_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.FontChanged
        ' The bold font comes from the control's own font, not the panel's, and both labels share
        ' it.
        lblName.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
        lblDisplayScore.Font = lblName.Font
    End Sub

    ''' <summary>
    ''' Checking one radio button unchecks the other, so both handlers fire; each one sets
    ''' BuildScore from its own Checked state.
    ''' </summary>
    Private Sub radioUseScore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioUseScore.CheckedChanged
        If Loading Then Return
        If radioUseScore.Checked Then
            BuildScore = False
        Else
            BuildScore = True
        End If
        RefreshDisplay()

    End Sub

    Private Sub radioBuildScore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioBuildScore.CheckedChanged
        If Loading Then Return
        If radioBuildScore.Checked Then
            BuildScore = True
            ' Switching into build mode takes the score setting from the checkbox.
            IncludeScore = Not chkDoNotIncludeScore.Checked
        Else
            BuildScore = False
        End If
        RefreshDisplay()

    End Sub

    Private Sub txtFront_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFront.Validated
        ' The text is written to the item's tag first, so RefreshDisplay reads it back into
        ' txtFront after recalculating.
        pItem.TagItem("scorefront") = txtFront.Text
        RefreshDisplay()

    End Sub

    Private Sub txtBack_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBack.Validated
        pItem.TagItem("scoreback") = txtBack.Text
        RefreshDisplay()

    End Sub

    Private Sub chkDoNotIncludeScore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoNotIncludeScore.CheckedChanged
        If Loading Then Return
        If chkDoNotIncludeScore.Checked Then
            IncludeScore = False
        Else
            IncludeScore = True
        End If
        RefreshDisplay()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pItem = Nothing
    End Sub

    Public Sub BuildDisplay()
        If pItem Is Nothing Then Return
        ' Loading stops the CheckedChanged handlers from firing RefreshDisplay while the controls
        ' are set from the item. Without it, radioBuildScore's handler would take IncludeScore from
        ' the checkbox before the formula is read.
        Loading = True
        ' An empty formula means plain-score mode; in that case IncludeScore keeps its earlier
        ' value.
        If pItem.TagItem("displayscoreformula") = "" Then
            BuildScore = False
            radioUseScore.Checked = True
            radioBuildScore.Checked = False
        Else
            BuildScore = True
            radioUseScore.Checked = False
            radioBuildScore.Checked = True
            ' The match ignores case. For example, a formula of "%front%%back%" has no %value%, so
            ' IncludeScore becomes False and the checkbox ends up checked.
            If InStr(pItem.TagItem("displayscoreformula").ToLower, "%value%") > 0 Then
                IncludeScore = True
            Else
                IncludeScore = False
            End If

        End If
        If IncludeScore Then
            chkDoNotIncludeScore.Checked = False
        Else
            chkDoNotIncludeScore.Checked = True
        End If
        Loading = False
        RefreshDisplay()

    End Sub
    Public Sub RefreshDisplay()
        If pItem Is Nothing Then Return
        Refreshing = True
        Refreshing = False
        ' In build mode the formula is rewritten on every refresh, so any hand-written formula is
        ' replaced by one of the two fixed forms.
        If BuildScore Then
            grpBuild.Enabled = True
            If IncludeScore Then
                pItem.TagItem("displayscoreformula") = "%front%%value%%back%"
            Else
                pItem.TagItem("displayscoreformula") = "%front%%back%"
            End If
            Dim pVariable As New Variable

            pVariable = New Variable
            pVariable.Name = "%front%"
            pVariable.Value = "$val(me::scorefront)"
            ' Any existing variable with the same CollectionKey is removed before the add, so
            ' repeated refreshes keep one entry per placeholder instead of adding duplicates.
            If pItem.Vars.Contains(pVariable.CollectionKey) Then pItem.Vars.Remove(pVariable.CollectionKey)
            pItem.Vars.Add(pVariable, pVariable.CollectionKey)
            pVariable = New Variable
            pVariable.Name = "%back%"
            pVariable.Value = "$val(me::scoreback)"
            If pItem.Vars.Contains(pVariable.CollectionKey) Then pItem.Vars.Remove(pVariable.CollectionKey)
            pItem.Vars.Add(pVariable, pVariable.CollectionKey)

            pVariable = New Variable
            pVariable.Name = "%value%"
            pVariable.Value = "$val(me::score)"
            If pItem.Vars.Contains(pVariable.CollectionKey) Then pItem.Vars.Remove(pVariable.CollectionKey)
            pItem.Vars.Add(pVariable, pVariable.CollectionKey)
        Else
            grpBuild.Enabled = False
            ' In plain-score mode the formula is cleared and the three placeholder variables are
            ' removed; the new Variable objects here only supply their CollectionKey for that
            ' removal.
            pItem.TagItem("displayscoreformula") = ""
            Dim pVariable As New Variable

            pVariable = New Variable
            pVariable.Name = "%front%"
            pVariable.Value = "$val(me::scorefront)"
            If pItem.Vars.Contains(pVariable.CollectionKey) Then pItem.Vars.Remove(pVariable.CollectionKey)
            pVariable = New Variable
            pVariable.Name = "%back%"
            pVariable.Value = "$val(me::scoreback)"
            If pItem.Vars.Contains(pVariable.CollectionKey) Then pItem.Vars.Remove(pVariable.CollectionKey)

            pVariable = New Variable
            pVariable.Name = "%value%"
            pVariable.Value = "$val(me::score)"
            If pItem.Vars.Contains(pVariable.CollectionKey) Then pItem.Vars.Remove(pVariable.CollectionKey)
        End If
        ' Calculate runs after the formula and Vars change, so DisplayScore reflects the new
        ' settings before it is shown.
        pItem.Calculate()
        lblName.Text = pItem.DisplayName
        lblDisplayScore.Text = pItem.DisplayScore
        txtFront.Text = pItem.TagItem("scorefront")
        ' txtScore shows the item's base display score, while lblDisplayScore shows the result
        ' after the formula is applied.
        txtScore.Text = pItem.BaseDisplayScore
        txtBack.Text = pItem.TagItem("scoreback")
    End Sub

End Class
