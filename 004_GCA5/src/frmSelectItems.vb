Imports GCA5Engine
''' <summary>
''' The select dialog of a trait or template: the user checks between MinNumber and MaxNumber of
''' the offered library traits. On OK each new trait is added to the character (ItemsAdded), and a
''' trait the character already has is raised one step instead (ExistingItemsAdded, with its old
''' level kept in "waslevel" so a later cancel can restore it). Spent/used values are written back
''' to the options.
''' </summary>
Public Class frmSelectItems

    ''' <summary>
    ''' One object serves as both input and output: the choices, limits and character come in
    ''' through it, and the results go back out through it.
    ''' </summary>
    Private MyOptions As DialogOptions_Select

    Private Class SelectItem
        Public ReadOnly Trait As SystemTrait
        Public Sub New(ByVal t As SystemTrait)
            Trait = t
        End Sub
        Public Overrides Function ToString() As String
            ' Flag 1 marks a recommended choice.
            Return Trait.FullNameTL & If(Trait.Flag = 1, "  (recommended)", "")
        End Function
    End Class

    Public Property Options() As DialogOptions_Select
        Get
            Return MyOptions
        End Get
        Set(ByVal value As DialogOptions_Select)
            MyOptions = value
            lstItems.Items.Clear()
            If MyOptions Is Nothing Then Exit Property
            ' Set to canceled up front, so that any way of closing other than OK leaves it
            ' canceled; only btnOK_Click clears it.
            MyOptions.WasCanceled = True
            If MyOptions.FormTitle <> "" Then Me.Text = MyOptions.FormTitle
            lblExplainer.Text = MyOptions.DialogNumberCaption & vbCrLf & MyOptions.FormExplainer
            For i As Integer = 1 To MyOptions.ListItems.Count
                lstItems.Items.Add(New SelectItem(MyOptions.ListItems.Item(i)))
            Next
            ' The list has just been refilled with nothing checked, so the status starts at zero.
            ShowStatus(0)
        End Set
    End Property

    ''' <summary>
    ''' For example, min 1 and max 3 gives "1 to 3", min 2 and max 2 gives "2", and min 1 with max 0
    ''' (no upper bound) gives "1".
    ''' </summary>
    Private Function RangeText() As String
        If MyOptions.MaxNumber > 0 AndAlso MyOptions.MaxNumber <> MyOptions.MinNumber Then
            Return MyOptions.MinNumber & " to " & MyOptions.MaxNumber
        End If
        Return CStr(Math.Max(MyOptions.MinNumber, MyOptions.MaxNumber))
    End Function

    Private Sub ShowStatus(ByVal count As Integer)
        lblStatus.Text = "Selected " & count & " of " & RangeText()
        If MyOptions.MaxCost > 0 Then lblStatus.Text &= " (up to " & MyOptions.MaxCost & " points)"
    End Sub

    Private Sub lstItems_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstItems.ItemCheck
        If MyOptions Is Nothing Then Exit Sub
        ' ItemCheck fires before the check state changes, so CheckedItems still holds the old
        ' count. For example, with 2 items checked, checking a third shows 3.
        ShowStatus(lstItems.CheckedItems.Count + If(e.NewValue = CheckState.Checked, 1, -1))
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim count As Integer = lstItems.CheckedItems.Count
        ' A MaxNumber of 0 means no upper limit; only MinNumber is enforced then.
        If count < MyOptions.MinNumber OrElse (MyOptions.MaxNumber > 0 AndAlso count > MyOptions.MaxNumber) Then
            MsgBox("Please select " & RangeText() & " items.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim Chr As GCACharacter = MyOptions.CurrentCharacter
        Dim Spent As Double = 0
        For Each si As SelectItem In lstItems.CheckedItems
            ' A choice counts as already owned when the character has a trait with the same full
            ' name and type.
            Dim existing As GCATrait = Chr.ItemByNameAndExt(si.Trait.FullName, si.Trait.ItemType)
            If existing IsNot Nothing Then
                Dim wasPoints As Double = existing.Points
                ' The old level and points are stored as tags before Increment, so the step can be
                ' undone and its cost measured. For example, 10 points becoming 15 adds 5 to
                ' Spent.
                existing.TagItem("waslevel") = existing.Level.ToString
                existing.TagItem("waspoints") = wasPoints.ToString
                existing.Increment()
                MyOptions.ExistingItemsAdded.Add(existing)
                ' A raised trait goes into both lists, so ItemsAdded covers every choice that was
                ' made.
                MyOptions.ItemsAdded.Add(existing)
                Spent += existing.Points - wasPoints
            Else
                Dim newKey As Long = Chr.AddItemFromSystem(si.Trait.CollectionKey, "")
                ' The key returned by AddItemFromSystem is looked up with a "k" prefix; if no
                ' trait is found, the choice is neither recorded nor priced.
                Dim added As GCATrait = Chr.Items("k" & newKey)
                If added IsNot Nothing Then
                    MyOptions.ItemsAdded.Add(added)
                    Spent += added.Points
                End If
            End If
        Next
        MyOptions.UsedSlots = count
        ' For example, min 1, max 3 and 2 chosen leaves 1 unused slot, while min 2, max 0 and 2
        ' chosen leaves 0.
        MyOptions.UnusedSlots = Math.Max(0, Math.Max(MyOptions.MaxNumber, MyOptions.MinNumber) - count)
        MyOptions.SpentPoints = Spent
        ' Spent is not checked against MaxCost here, so this can go negative: MaxCost 10 with 12
        ' spent gives -2.
        MyOptions.UnspentPoints = If(MyOptions.MaxCost > 0, MyOptions.MaxCost - Spent, 0)
        MyOptions.WasCanceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' This repeats the default set in Options, for the case where Cancel follows an earlier OK
        ' on the same options.
        MyOptions.WasCanceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmSelectItems_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        btnCancel.Left = pnlBottom.ClientSize.Width - btnCancel.Width - 6
        btnOK.Left = btnCancel.Left - btnOK.Width - 6
    End Sub
End Class
