''' <summary>
''' A dialog that edits a set of duplication rules, with a name pattern, a copy count, an insert
''' position and a clear-history option. Assigning DuplicationRules copies the incoming rules into
''' the form's own instance and loads them into the controls. Each control's change handler writes
''' its value back into that instance, but does nothing while Refreshing is set, so loading never
''' echoes values back. After the form closes, callers check Canceled and read DuplicationRules.
''' Canceled starts True, and within the form only the OK button clears it.
''' </summary>
Public Class frmDuplicatePartyCard
    ''' <summary>
    ''' Set only for the length of RefreshForm, so the change handlers can tell a programmatic load
    ''' from a user edit.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Defaults to True, so closing through the title bar or Escape also reports the dialog as
    ''' canceled.
    ''' </summary>
    Private _Canceled As Boolean = True
    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal value As Boolean)
            _Canceled = value
        End Set
    End Property

    Private MyDuplicationRules As New GCA5Engine.DuplicationRules
    Public Property DuplicationRules() As GCA5Engine.DuplicationRules
        Get
            Return MyDuplicationRules
        End Get
        Set(ByVal value As GCA5Engine.DuplicationRules)
            ' The passed object is the source and the form's instance is the target, so the getter
            ' returns the form's own object, not the one the caller supplied; a Nothing value
            ' throws here.
            value.CopyTo(MyDuplicationRules)
            RefreshForm()
        End Set
    End Property
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _Canceled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        _Canceled = True
        Me.Close()
    End Sub

    Private Sub cmbName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbName.TextChanged
        If Refreshing = True Then Return
        MyDuplicationRules.DuplicateName = cmbName.Text
    End Sub

    Private Sub trackDupeCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackDupeCount.ValueChanged
        If Refreshing = True Then Return
        ' The track bar and numeric box mirror each other. Setting the other control to the same
        ' value raises no further change, so the two handlers cannot loop.
        MyDuplicationRules.DuplicateCount = trackDupeCount.Value
        numDupeCount.Value = MyDuplicationRules.DuplicateCount
    End Sub

    Private Sub numDupeCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numDupeCount.ValueChanged
        If Refreshing = True Then Return
        ' The numeric box holds a Decimal. The track bar assignment below throws if the value is
        ' outside the track bar's Minimum to Maximum range.
        MyDuplicationRules.DuplicateCount = CType(numDupeCount.Value, Integer)
        trackDupeCount.Value = MyDuplicationRules.DuplicateCount
    End Sub

    Private Sub radInsertAfter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radInsertAfter.CheckedChanged
        If Refreshing = True Then Return
        ' Moving the selection raises CheckedChanged on both the old and the new button, so each
        ' handler only needs to write its own flag.
        If radInsertAfter.Checked = True Then
            MyDuplicationRules.DuplicateInsertAfterCurrent = True
        Else
            MyDuplicationRules.DuplicateInsertAfterCurrent = False
        End If
    End Sub

    Private Sub radInsertAtFront_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radInsertAtFront.CheckedChanged
        If Refreshing = True Then Return
        If radInsertAtFront.Checked = True Then
            MyDuplicationRules.DuplicateInsertAtFront = True
        Else
            MyDuplicationRules.DuplicateInsertAtFront = False
        End If
    End Sub

    Private Sub radInsertAtBack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radInsertAtBack.CheckedChanged
        If Refreshing = True Then Return
        If radInsertAtBack.Checked = True Then
            MyDuplicationRules.DuplicateInsertAtBack = True
        Else
            MyDuplicationRules.DuplicateInsertAtBack = False
        End If
    End Sub

    Private Sub chkClearHistory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClearHistory.CheckedChanged
        If Refreshing = True Then Return
        If chkClearHistory.Checked = True Then
            MyDuplicationRules.ClearHistory = True
        Else
            MyDuplicationRules.ClearHistory = False
        End If
    End Sub

    Private Sub frmDuplicatePartyCard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub frmDuplicatePartyCard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillList()
    End Sub
    Private Sub FillList()
        ' These eight entries are only suggestions; the combo box text can still be typed freely
        ' and is saved as is.
        cmbName.Items.Clear()
        cmbName.BeginUpdate()
        cmbName.Items.Add("%name%")
        cmbName.Items.Add("%name% #%num%")
        cmbName.Items.Add("%name% #%num% of %count%")
        cmbName.Items.Add("%name% [%num% of %count%]")

        cmbName.Items.Add("%fullname%")
        cmbName.Items.Add("%fullname% #%num%")
        cmbName.Items.Add("%fullname% #%num% of %count%")
        cmbName.Items.Add("%fullname% [%num% of %count%]")
        cmbName.EndUpdate()
    End Sub
    Private Sub RefreshForm()
        Refreshing = True

        ' Both controls are set while Refreshing is True, so their handlers return early instead
        ' of writing the values back.
        numDupeCount.Value = MyDuplicationRules.DuplicateCount
        trackDupeCount.Value = MyDuplicationRules.DuplicateCount

        cmbName.Text = MyDuplicationRules.DuplicateName

        ' All three buttons are cleared first, so a selection left from earlier rules does not
        ' survive. The flags are then applied in the order After, Back, Front.
        radInsertAfter.Checked = False
        radInsertAtBack.Checked = False
        radInsertAtFront.Checked = False

        If MyDuplicationRules.DuplicateInsertAfterCurrent = True Then radInsertAfter.Checked = True
        If MyDuplicationRules.DuplicateInsertAtBack = True Then radInsertAtBack.Checked = True
        If MyDuplicationRules.DuplicateInsertAtFront = True Then radInsertAtFront.Checked = True

        chkClearHistory.Checked = MyDuplicationRules.ClearHistory

        ' Must be reset here, otherwise every later user edit would be ignored.
        Refreshing = False
    End Sub
End Class
