' Edits a private copy of a TraitViewportDefinition through a form. Assigning ViewportDefintion
' copies the given definition, fills the trait-type list and loads the controls. Each edit writes
' back to the copy and reloads the controls. The Loading flag stops handlers from writing back
' while the form fills its own controls. Criteria is rebuilt from the selected trait list name
' plus " where " plus the criteria text.
Imports GCA5Engine

Public Class frmViewportBuilder

    ''' <summary>
    ''' True while BuildList or RefreshForm set control values, so handlers that check it don't
    ''' write those values back or call RefreshForm again.
    ''' </summary>
    Private Loading As Boolean = False
    Private MyViewportDefinition As TraitViewportDefinition

    Public Property ViewportDefintion() As TraitViewportDefinition
        Get
            Return Me.MyViewportDefinition
        End Get
        Set(ByVal value As TraitViewportDefinition)

            ' The form works on a new copy, so edits don't touch the caller's object until it
            ' reads this property back.
            Me.MyViewportDefinition = New TraitViewportDefinition
            value.CopyTo(Me.MyViewportDefinition)

            ' BuildList must come first: RefreshForm sets SelectedIndex, which needs the list
            ' items to exist.
            Me.BuildList()
            Me.RefreshForm()
        End Set
    End Property

    Private Sub frmViewportBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub txtLabel_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLabel.Validated
        If Loading = True Then Exit Sub

        Me.MyViewportDefinition.Label = Me.txtLabel.Text

        Me.RefreshForm()

    End Sub

    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Validated
        If Loading = True Then Exit Sub

        Me.MyViewportDefinition.Name = Me.txtName.Text

        Me.RefreshForm()
    End Sub

    Private Sub txtDescription_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.Validated
        If Loading = True Then Exit Sub

        Me.MyViewportDefinition.Description = Me.txtDescription.Text

        Me.RefreshForm()
    End Sub

    Private Sub txtCriteria_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCriteria.Validated
        If Loading = True Then Exit Sub

        Me.UpdateCriteria()
    End Sub

    Private Sub cmbTraitTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTraitTypes.SelectedIndexChanged

        If Loading = True Then Exit Sub

        Me.UpdateCriteria()

    End Sub

    ''' <summary>
    ''' This handler doesn't check Loading, so it also runs when RefreshForm changes Checked.
    ''' Whenever it runs, it replaces the criteria text and rebuilds Criteria.
    ''' </summary>
    Private Sub chkEntireList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEntireList.CheckedChanged

        If Me.chkEntireList.Checked = True Then
            Me.MyViewportDefinition.UseEntireList = True
        Else
            Me.MyViewportDefinition.UseEntireList = False
        End If

        Select Case Me.MyViewportDefinition.UseEntireList
            Case True
                Me.txtCriteria.Text = "all is {all}"
                Me.UpdateCriteria()
                Me.txtCriteria.Enabled = False

            Case Else
                Me.txtCriteria.Text = "name isnot {}"
                Me.UpdateCriteria()
                Me.txtCriteria.Enabled = True

        End Select

    End Sub

    Private Sub BuildList()
        If Me.MyViewportDefinition Is Nothing Then Exit Sub

        Loading = True

        Me.cmbTraitTypes.SuspendLayout()
        Me.cmbTraitTypes.Items.Clear()
        ' Item index i - 1 holds list number i, the mapping used by RefreshForm (TraitType - 1)
        ' and UpdateCriteria (SelectedIndex + 1).
        For i As Integer = 1 To 12
            Me.cmbTraitTypes.Items.Add(modHelperFunctions.ReturnListNameNew(i))
        Next
        Me.cmbTraitTypes.ResumeLayout()

        ' Shows the criteria without the trait-list prefix, which UpdateCriteria adds back.
        Me.txtCriteria.Text = Me.MyViewportDefinition.CriteriaNoTraits()

        Loading = False
    End Sub

#Region "Refresh Form"
    ''' <summary>
    ''' This just refreshes the Form if something changes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshForm()

        If Me.MyViewportDefinition Is Nothing Then Exit Sub

        Loading = True

        ' For example, a TraitType of 3 selects index 2, the third list name added by BuildList.
        Me.cmbTraitTypes.SelectedIndex = CInt(Me.MyViewportDefinition.TraitType) - 1

        Me.txtName.Text = Me.MyViewportDefinition.Name
        Me.txtLabel.Text = Me.MyViewportDefinition.Label
        Me.txtDescription.Text = Me.MyViewportDefinition.Description

        If Me.MyViewportDefinition.UseEntireList = True Then
            Me.chkEntireList.Checked = True
        Else
            Me.chkEntireList.Checked = False
        End If

        ' Shows the stored criteria rendered as BBCode, so the user can check what was built.
        Me.lblVerification.Text = Me.MyViewportDefinition.CriteriaBBCode()

        Loading = False

    End Sub
#End Region

    Private Sub UpdateCriteria()

        ' For example, with index 0 selected and text "name isnot {}", Criteria becomes
        ' ReturnListNameNew(1) & " where name isnot {}".
        Dim strNew As String = modHelperFunctions.ReturnListNameNew(Me.cmbTraitTypes.SelectedIndex + 1) & " where "
        strNew &= txtCriteria.Text

        Me.MyViewportDefinition.Criteria = strNew

        Me.RefreshForm()

    End Sub

End Class
