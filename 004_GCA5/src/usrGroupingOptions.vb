' A user control that edits one TraitListGroupingOptions object in place. RefreshForm copies the
' object's values into the radio buttons, checkboxes, tag combo and values box, and each control's
' change handler writes its value back into that same object. The Refreshing flag keeps those
' handlers from writing back while RefreshForm is setting the controls. TagRefs fills the tag
' combo and also gives CheckTagWarning the group of each tag. Setting TagRefs refills the combo
' only and does not re-run RefreshForm.
Imports GCA5Engine

Public Class usrGroupingOptions

    ' Whether updates are occurring due to the form being loaded or something.
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' The getter returns this same reference, so a caller holding the object sees each handler's
    ''' edits without reading Options again.
    ''' </summary>
    Private MyOptions As TraitListGroupingOptions
    Private MyTagRefs As SortedTagRefCollection
    ''' <summary>
    ''' Assigning replaces the edited object and re-syncs every control from it; assigning Nothing
    ''' leaves the controls as they were, because RefreshForm returns early.
    ''' </summary>
    Public Property Options() As TraitListGroupingOptions
        Set(ByVal value As TraitListGroupingOptions)
            MyOptions = value
            RefreshForm()
        End Set
        Get
            Return MyOptions
        End Get
    End Property
    ''' <summary>
    ''' Assigning rebuilds the combo's item list; assigning Nothing keeps the old items.
    ''' </summary>
    Public Property TagRefs() As SortedTagRefCollection
        Set(ByVal value As SortedTagRefCollection)
            MyTagRefs = value
            RefreshTagList()
        End Set
        Get
            Return MyTagRefs
        End Get
    End Property


    ''' <summary>
    ''' Creating a default options object means the handlers never write into Nothing before Options
    ''' is assigned.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyOptions = New TraitListGroupingOptions

    End Sub

    Private Sub radNoGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNoGroup.CheckedChanged
        ' The handlers check the Refreshing flag, so control changes made by RefreshForm are not
        ' written back into the options.
        If Refreshing Then Return
        ' CheckedChanged fires on the button being unchecked as well as on the one being checked,
        ' so only the newly checked button writes GroupingType.
        If radNoGroup.Checked Then
            MyOptions.GroupingType = TraitGroupingType.None
            RefreshForm()
        End If
    End Sub

    Private Sub radGroupByCat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radGroupByCat.CheckedChanged
        If Refreshing Then Return
        If radGroupByCat.Checked Then
            MyOptions.GroupingType = TraitGroupingType.ByCategory
            RefreshForm()
        End If
    End Sub
    Private Sub radGroupByTag_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radGroupByTag.CheckedChanged
        If Refreshing Then Return
        If radGroupByTag.Checked Then
            MyOptions.GroupingType = TraitGroupingType.ByTag
            RefreshForm()
        End If
    End Sub

    Private Sub chkIncludeTagPartInHeader_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeTagPartInHeader.CheckedChanged
        If Refreshing Then Return
        ' The form is refreshed so that dependent controls update their visibility and enabled
        ' state.
        If chkIncludeTagPartInHeader.Checked Then
            MyOptions.IncludeTagPartInHeader = True
        Else
            MyOptions.IncludeTagPartInHeader = False
        End If
        RefreshForm()
    End Sub

    Private Sub chkSpecifiedValuesOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSpecifiedValuesOnly.CheckedChanged
        If Refreshing Then Return
        If chkSpecifiedValuesOnly.Checked Then
            MyOptions.SpecifiedValuesOnly = True
        Else
            MyOptions.SpecifiedValuesOnly = False
        End If
        RefreshForm()
    End Sub

    Private Sub chkGroupsAtEnd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupsAtEnd.CheckedChanged
        If Refreshing Then Return
        If chkGroupsAtEnd.Checked Then
            MyOptions.GroupsAtEnd = True
        Else
            MyOptions.GroupsAtEnd = False
        End If
        RefreshForm()
    End Sub

    ''' <summary>
    ''' Picking an item raises this event, while typing raises TextUpdate, so both handlers store
    ''' the text. Neither handler calls RefreshForm, which would reset the combo's Text while the
    ''' user is editing it.
    ''' </summary>
    Private Sub cmbSpecifiedTag_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSpecifiedTag.SelectedIndexChanged
        If Refreshing Then Return
        MyOptions.SpecifiedTag = cmbSpecifiedTag.Text
        CheckTagWarning()
    End Sub

    Private Sub cmbSpecifiedTag_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSpecifiedTag.TextUpdate
        If Refreshing Then Return
        MyOptions.SpecifiedTag = cmbSpecifiedTag.Text
        CheckTagWarning()
    End Sub

    ''' <summary>
    ''' No refresh is needed, because nothing else on the form depends on the list text.
    ''' </summary>
    Private Sub txtSpecifiedValuesList_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSpecifiedValuesList.TextChanged
        If Refreshing Then Return
        MyOptions.SpecifiedValuesList = txtSpecifiedValuesList.Text
    End Sub

    Private Sub usrGroupingOptions_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrGroupingOptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub

    Private Sub AdjustLayout()

    End Sub

    Private Sub RefreshForm()

        If MyOptions Is Nothing Then Return

        ' Every assignment below raises a change event, and without this flag each one would write
        ' partial values back into MyOptions and call RefreshForm again.
        Refreshing = True

        ' All three buttons are cleared first, so only the matching one ends checked; any unlisted
        ' GroupingType falls to radNoGroup.
        radGroupByCat.Checked = False
        radGroupByTag.Checked = False
        radNoGroup.Checked = False
        Select Case MyOptions.GroupingType
            Case TraitGroupingType.ByCategory
                radGroupByCat.Checked = True
            Case TraitGroupingType.ByTag
                radGroupByTag.Checked = True
            Case Else
                radNoGroup.Checked = True
        End Select
        cmbSpecifiedTag.Text = MyOptions.SpecifiedTag
        chkSpecifiedValuesOnly.Checked = False
        If MyOptions.SpecifiedValuesOnly Then chkSpecifiedValuesOnly.Checked = True
        txtSpecifiedValuesList.Text = MyOptions.SpecifiedValuesList
        chkIncludeTagPartInHeader.Checked = False
        If MyOptions.IncludeTagPartInHeader Then chkIncludeTagPartInHeader.Checked = True
        chkGroupsAtEnd.Checked = False
        If MyOptions.GroupsAtEnd Then chkGroupsAtEnd.Checked = True
        ' The warning is checked only after the grouping type and tag have been loaded, because it
        ' depends on both.
        CheckTagWarning()

        ' Options renderings
        Select Case MyOptions.GroupingType
            ' GroupsAtEnd is shown here, then hidden again below unless SpecifiedValuesOnly is
            ' checked. For example, with SpecifiedValuesOnly off, the values panel is visible but
            ' disabled and GroupsAtEnd is hidden.
            Case TraitGroupingType.ByCategory
                lblSpecifiedTag.Hide()
                pnlSpecifiedTag.Hide()
                chkIncludeTagPartInHeader.Hide()
                lblIncludeTagPartInHeader.Hide()
                chkSpecifiedValuesOnly.Show()
                pnlSpecifiedValuesList.Show()
                lblGroupsAtEnd.Show()
                chkGroupsAtEnd.Show()
                If chkSpecifiedValuesOnly.Checked Then
                    pnlSpecifiedValuesList.Enabled = True
                Else
                    pnlSpecifiedValuesList.Enabled = False
                End If
                If chkSpecifiedValuesOnly.Checked Then
                    lblGroupsAtEnd.Show()
                    chkGroupsAtEnd.Show()
                Else
                    lblGroupsAtEnd.Hide()
                    chkGroupsAtEnd.Hide()
                End If
            ' Tag grouping follows the category rules and also shows the tag picker and the
            ' header-part option.
            Case TraitGroupingType.ByTag
                lblSpecifiedTag.Show()
                pnlSpecifiedTag.Show()
                chkIncludeTagPartInHeader.Show()
                lblIncludeTagPartInHeader.Show()
                chkSpecifiedValuesOnly.Show()
                pnlSpecifiedValuesList.Show()
                If chkSpecifiedValuesOnly.Checked Then
                    pnlSpecifiedValuesList.Enabled = True
                Else
                    pnlSpecifiedValuesList.Enabled = False
                End If
                If chkSpecifiedValuesOnly.Checked Then
                    lblGroupsAtEnd.Show()
                    chkGroupsAtEnd.Show()
                Else
                    lblGroupsAtEnd.Hide()
                    chkGroupsAtEnd.Hide()
                End If
            ' With no grouping, every dependent control is hidden.
            Case Else
                lblSpecifiedTag.Hide()
                pnlSpecifiedTag.Hide()
                chkIncludeTagPartInHeader.Hide()
                lblIncludeTagPartInHeader.Hide()
                chkSpecifiedValuesOnly.Hide()
                pnlSpecifiedValuesList.Hide()
                lblGroupsAtEnd.Hide()
                chkGroupsAtEnd.Hide()
        End Select

        Refreshing = False

    End Sub

    ''' <summary>
    ''' Tag names are added in the collection's enumeration order; BeginUpdate and EndUpdate hold
    ''' off repainting until all items are in.
    ''' </summary>
    Private Sub RefreshTagList()
        If MyTagRefs Is Nothing Then Return
        cmbSpecifiedTag.BeginUpdate()
        cmbSpecifiedTag.Items.Clear()
        Dim tagRef As TagRefItem
        For Each tagRef In MyTagRefs
            cmbSpecifiedTag.Items.Add(tagRef.Name)
        Next
        cmbSpecifiedTag.EndUpdate()
    End Sub

    ''' <summary>
    ''' The label is hidden first, so every early return leaves it hidden. It is shown only when
    ''' grouping is by tag, a tag is named, that name is in TagRefs, and its group is neither
    ''' UserDefined nor Standard. A typed name that is not in TagRefs shows no warning.
    ''' </summary>
    Private Sub CheckTagWarning()
        lblTagWarning.Hide()
        If MyTagRefs Is Nothing Then Return
        If MyOptions.GroupingType <> TraitGroupingType.ByTag Then Return
        ' This means that there is no tag selected yet by the user.
        If MyOptions.SpecifiedTag = "" Then Return
        If MyTagRefs.Contains(MyOptions.SpecifiedTag) Then
            Dim tag As TagRefItem = MyTagRefs.Item(MyOptions.SpecifiedTag)
            Select Case tag.Group
                Case TagGroups.UserDefined, TagGroups.Standard
                    lblTagWarning.Hide()
                Case Else
                    lblTagWarning.Show()
            End Select
        End If
    End Sub
End Class
