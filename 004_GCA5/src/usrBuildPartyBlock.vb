Imports GCA5Engine
''' <summary>
''' One block of a party console column in the card designer: its block type, minimum height and
''' trailing space, and for a trait list block its title and the trait types it lists.
''' </summary>
Public Class usrBuildPartyBlock

    Public Event DeleteMe(ByVal sender As Object)
    Public Event BuildChanged(ByVal sender As Object)

    Private MyBlock As GMConsoleItem
    Private Loading As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each t As ConsoleBlockType In [Enum].GetValues(GetType(ConsoleBlockType)).Cast(Of ConsoleBlockType).Distinct
            ' Distinct keeps enum names that share a value from adding the same block type more
            ' than once.
            cboType.Items.Add(t)
        Next
        ' List types 1 to 12 are offered, each shown by its long list name and matched to the
        ' block's ListTypes by number.
        For i As Integer = 1 To 12
            lstTypes.Items.Add(New TypeItem(i))
        Next
        ArrangeControls()
    End Sub

    ''' <summary>
    ''' Wraps a list type number so the checked list shows its name while keeping the number for
    ''' saving.
    ''' </summary>
    Private Class TypeItem
        Public ReadOnly ListType As Integer
        Public Sub New(ByVal t As Integer)
            ListType = t
        End Sub
        Public Overrides Function ToString() As String
            Return ReturnLongListName(ListType)
        End Function
    End Class

    Public Property BlockData() As GMConsoleItem
        Get
            Return MyBlock
        End Get
        Set(ByVal value As GMConsoleItem)
            ' Assigning a block reloads every control from it, and the handlers below then write
            ' edits straight back into this same object.
            MyBlock = value
            RefreshDisplay()
        End Set
    End Property

    Private Sub RefreshDisplay()
        If MyBlock Is Nothing Then Exit Sub
        ' Loading stays True while controls are filled, so the combo and check handlers ignore
        ' these programmatic changes.
        Loading = True
        cboType.SelectedItem = MyBlock.BlockType
        txtHeight.Text = MyBlock.MinimumHeight.ToString
        txtSpace.Text = MyBlock.AdditionalTrailingSpace.ToString
        ' Without a trait list block, the title and check marks keep whatever they showed before.
        If MyBlock.TraitListBlock IsNot Nothing Then
            txtTitle.Text = MyBlock.TraitListBlock.Title
            For i As Integer = 0 To lstTypes.Items.Count - 1
                Dim t As Integer = DirectCast(lstTypes.Items(i), TypeItem).ListType
                Dim found As Boolean = False
                For Each o In MyBlock.TraitListBlock.ListTypes
                    ' ListTypes holds objects, so each one is converted to Integer before it is
                    ' compared with the item's number.
                    If CInt(o) = t Then found = True
                Next
                lstTypes.SetItemChecked(i, found)
            Next
        End If
        Loading = False
        ArrangeControls()
    End Sub

    Private Sub ArrangeControls()
        ' Content width is at least 60, even when the control is narrower.
        Dim w As Integer = Math.Max(60, ClientSize.Width - 6)
        btnDelete.Location = New Point(ClientSize.Width - btnDelete.Width - 3, 3)
        cboType.Location = New Point(3, 3)
        cboType.Width = Math.Max(20, btnDelete.Left - 6)
        btnDelete.Height = cboType.Height
        lblHeight.Location = New Point(3, cboType.Bottom + 6)
        txtHeight.Location = New Point(ClientSize.Width - txtHeight.Width - 3, cboType.Bottom + 3)
        lblSpace.Location = New Point(3, txtHeight.Bottom + 6)
        txtSpace.Location = New Point(txtHeight.Left, txtHeight.Bottom + 3)
        Dim isList As Boolean = MyBlock IsNot Nothing AndAlso MyBlock.BlockType = ConsoleBlockType.TraitList
        lblTitle.Visible = isList
        txtTitle.Visible = isList
        lstTypes.Visible = isList
        Dim bottom As Integer = txtSpace.Bottom
        If isList Then
            lblTitle.Location = New Point(3, txtSpace.Bottom + 6)
            txtTitle.Location = New Point(3, lblTitle.Bottom + 3)
            txtTitle.Width = w
            lstTypes.Location = New Point(3, txtTitle.Bottom + 3)
            ' The type list is sized to six rows: with ItemHeight 13 it is 13 * 6 + 4 = 82 high.
            lstTypes.Size = New Size(w, lstTypes.ItemHeight * 6 + 4)
            bottom = lstTypes.Bottom
        End If
        ' The control's height fits its content plus 4, with the border difference added. For
        ' example, bottom 120, Height 110 and ClientSize.Height 106 give 128.
        Dim h As Integer = bottom + 4 + (Height - ClientSize.Height)
        ' Setting Height raises Resize, which calls this method again. Once the height matches,
        ' the call makes no further change.
        If Height <> h Then Height = h
    End Sub

    Private Sub usrBuildPartyBlock_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.FontChanged
        ArrangeControls()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        RaiseEvent DeleteMe(Me)
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        If Loading OrElse MyBlock Is Nothing OrElse cboType.SelectedItem Is Nothing Then Exit Sub
        MyBlock.BlockType = DirectCast(cboType.SelectedItem, ConsoleBlockType)
        ' Switching to a trait list creates an empty list block if none exists. Switching away
        ' keeps an existing one.
        If MyBlock.BlockType = ConsoleBlockType.TraitList AndAlso MyBlock.TraitListBlock Is Nothing Then
            MyBlock.TraitListBlock = New GMConsoleItemTraitList
        End If
        RefreshDisplay()
        RaiseEvent BuildChanged(Me)
    End Sub

    ''' <summary>
    ''' Either box's validation reads both boxes back into the block.
    ''' </summary>
    Private Sub txtNumbers_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeight.Validated, txtSpace.Validated
        If MyBlock Is Nothing Then Exit Sub
        ' Val takes the leading number, so "12abc" gives 12 and "abc" gives 0. CInt rounds 2.5 to
        ' 2, and the boxes are rewritten with the stored values.
        MyBlock.MinimumHeight = CInt(Val(txtHeight.Text))
        MyBlock.AdditionalTrailingSpace = CInt(Val(txtSpace.Text))
        txtHeight.Text = MyBlock.MinimumHeight.ToString
        txtSpace.Text = MyBlock.AdditionalTrailingSpace.ToString
        RaiseEvent BuildChanged(Me)
    End Sub

    Private Sub txtTitle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.Validated
        ' A title is kept only once the block has a trait list block.
        If MyBlock Is Nothing OrElse MyBlock.TraitListBlock Is Nothing Then Exit Sub
        MyBlock.TraitListBlock.Title = txtTitle.Text
        RaiseEvent BuildChanged(Me)
    End Sub

    Private Sub lstTypes_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstTypes.ItemCheck
        If Loading OrElse MyBlock Is Nothing OrElse MyBlock.TraitListBlock Is Nothing Then Exit Sub
        ' ItemCheck fires before the check changes, so the changing item's state comes from
        ' e.NewValue. The saved collection is rebuilt in list order.
        Dim types As New Collection
        For i As Integer = 0 To lstTypes.Items.Count - 1
            Dim isChecked As Boolean = If(i = e.Index, e.NewValue = CheckState.Checked, lstTypes.GetItemChecked(i))
            If isChecked Then types.Add(DirectCast(lstTypes.Items(i), TypeItem).ListType)
        Next
        MyBlock.TraitListBlock.ListTypes = types
        RaiseEvent BuildChanged(Me)
    End Sub
End Class
