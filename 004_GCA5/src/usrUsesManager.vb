Public Class usrUsesManager
    Private AllMyCurrentCheckBlocks As New Collection
    Private MyItems As New Collection
    Private IAmActive As Boolean = False
    Private MyAutoSize As Boolean = False

    ''' <summary>
    ''' Also fires when the scrollbar appears or disappears, which changes the usable width.
    ''' </summary>
    Private Sub flowPanel_ClientSizeChanged(sender As Object, e As System.EventArgs) Handles flowPanel.ClientSizeChanged
        Me.FixSizes()
    End Sub

    Private Sub usrUsesManager_FontChanged(sender As Object, e As System.EventArgs) Handles MyBase.FontChanged
        Me.RefreshForm()
    End Sub

    Public Function DesiredHeight() As Integer
        Dim TotalHeight As Integer = 0

        ' Preferred height for the panel's current width, so it depends on the widths set in
        ' FixSizes.
        TotalHeight = Me.flowPanel.GetPreferredSize(Me.flowPanel.Size).Height

        Return TotalHeight
    End Function

    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.SettingsBindable(True), _
     System.ComponentModel.Bindable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.Category("Layout"), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.Description("Specifies whether the control will automatically size itself to fit its contents (only adjusts height).")> _
    Public Overrides Property AutoSize() As Boolean
        Get
            Return MyAutoSize
        End Get
        Set(value As Boolean)
            MyAutoSize = value
            FixSizes()
        End Set
    End Property

    Public ReadOnly Property HasContent()
        Get
            Return IAmActive
        End Get
    End Property

    Public Sub SetSelectedItems(ByVal SelectedItems As GCA5Engine.SortedTraitCollection)
        SetMyItemsFromSelectedItems(SelectedItems)
        ' With no abilities, the form is not refreshed and HasContent becomes False.
        If Me.MyItems.Count = 0 Then
            IAmActive = False
            Exit Sub
        End If
        IAmActive = True
        RefreshForm()
    End Sub

    Public Sub SetSelectedItems(ByVal Trait As GCA5Engine.GCATrait)
        SetMyItemsFromSelectedTrait(Trait)
        If Me.MyItems.Count = 0 Then
            IAmActive = False
            Exit Sub
        End If
        IAmActive = True
        RefreshForm()
    End Sub

    Public Sub Clear()
        ' Only the blocks are dropped. MyItems and HasContent keep their values.
        Me.Text = "No applicable items."
        Me.flowPanel.Controls.Clear()
        AllMyCurrentCheckBlocks.Clear()
    End Sub

    Public Sub RefreshForm()
        'This function does the actual work and should be called only when 
        'someone changes the myItem parameter
        Dim ThisAbility As GCA5Engine.Mode
        Dim i As Integer
        Dim HoldMyBlock As MiserCheckBlock
        Dim Owner As GCA5Engine.GCATrait
        Dim MySolver As String
        Dim HoldThisUnmatched As New Collection
        Dim count As Integer
        Dim uses As Integer = 1
        Dim total As Integer
        Dim MyString As String = ""

        'Initialize our variables
        count = 0
        total = 0

        If MyItems Is Nothing Then Exit Sub
        If MyItems.Count = 0 Then Exit Sub
        'No point in doing anything if we don't have anything to work with

        Me.Text = "The Floater"

        'First, get rid of any MiserCheckBlocks which have no applicable
        'ability in the myItems collection
        For i = AllMyCurrentCheckBlocks.Count To 1 Step -1
            ' Walks backwards because Collection indexes are 1-based and removing item i shifts
            ' the later items down; going forwards would skip blocks.
            HoldMyBlock = CType(AllMyCurrentCheckBlocks(i), MiserCheckBlock)
            ThisAbility = CType(HoldMyBlock.Tag, GCA5Engine.Mode)
            If MyItems.Contains(ThisAbility.CollectionKey) Then
                'This is applicable and will continue to be in our checkblock
                'collection
            Else
                Me.flowPanel.Controls.Remove(HoldMyBlock)
                ' Clearing Tag makes any event from this block fall into the unhooked branch of
                ' the handlers rather than writing to an ability that is no longer shown.
                HoldMyBlock.Tag = Nothing
                HoldMyBlock.Visible = False
                ' Removed blocks are kept only for the rest of this refresh, because this
                ' collection is local. They still carry the handlers added when they were created.
                HoldThisUnmatched.Add(HoldMyBlock)
                AllMyCurrentCheckBlocks.Remove(i)
            End If
        Next

        ' True means the text goes through the solver against Owner rather than being read as a
        ' plain number.
        Dim RestoreSuspension As Boolean = False

        'Then, go through the myItems collection; if they don't have a
        'corresponding MiserCheckBLock then make one; fill them all
        'with the appropriate data
        flowPanel.SuspendLayout()
        For Each ThisAbility In MyItems
            Owner = GCA5Engine.modHelperFunctions.RootOwnerItem(ThisAbility.Owner)
            MySolver = ThisAbility.TagItem("uses_sections").ToLower

            'At this point, we determine total count, which consists of 
            'the number of times a thing uses something, times the 
            'number of times that thing can be active.
            If MySolver <> "" Then
                RestoreSuspension = False

                ' A leading "=" marks a solver expression. It is stripped before solving.
                If MySolver.StartsWith("=") Then
                    MySolver = Mid(MySolver, 2)
                    RestoreSuspension = True
                End If

                ' Text that mentions count also goes through the solver even without a leading
                ' "=".
                If (Not RestoreSuspension) AndAlso MySolver.Contains("count") Then
                    'We have to factor in the solver
                    GCA5Engine.modTools.ReplaceAll(MySolver, "count", Owner.TagItem("count"))
                    RestoreSuspension = True
                End If

                If RestoreSuspension Then
                    count = CInt(GCA5Engine.modSolver.Solver(MySolver, Owner))
                Else
                    Try
                        ' Val reads only the leading number and Int drops the fraction, so "2.7x"
                        ' gives 2 and text with no number gives 0. The Catch covers CInt overflow
                        ' on huge values.
                        count = CInt(Int(Val(MySolver)))
                    Catch ex As Exception
                        count = 1
                    End Try
                End If
            Else : count = 1
            End If

            ' Only zero is raised to 1. Negative results are left as they are.
            If count = 0 Then count = 1
            'A zero value would be meaningless in this situation, since people with zero
            'sections of something use nothing; therefore, if TotalSectionCount was left 0,
            'change it to 1


            'This section sets the number of uses of the item (like shields) which are 
            'required for the thing which has them
            MySolver = ThisAbility.TagItem("uses").ToLower()

            ' Same rules as uses_sections above, but here a zero result is not raised. It makes
            ' total 0 and skips the block.
            If MySolver <> "" Then
                RestoreSuspension = False

                If MySolver.StartsWith("=") Then
                    MySolver = Mid(MySolver, 2)
                    RestoreSuspension = True
                End If

                If (Not RestoreSuspension) AndAlso MySolver.Contains("count") Then
                    'We have to factor in the solver
                    GCA5Engine.modTools.ReplaceAll(MySolver, "count", Owner.TagItem("count"))
                    RestoreSuspension = True
                End If

                If RestoreSuspension Then
                    uses = CInt(GCA5Engine.modSolver.Solver(MySolver, Owner))
                Else
                    Try
                        uses = CInt(Int(Val(MySolver)))
                    Catch ex As Exception
                        uses = 1
                    End Try
                End If
            Else : uses = 1
            End If

            ' For example, 3 uses per section and 2 sections give 6 boxes.
            total = uses * count

            MyString = ThisAbility.TagItem("uses_used").ToLower

            ' With a zero total no block is built or refreshed. An existing block for this key is
            ' left showing its earlier data.
            If total <> 0 Then 'Just in case we have a zero-count uses
                If AllMyCurrentCheckBlocks.Contains(ThisAbility.CollectionKey) Then
                    'We already have a block for this thing, no need to create anything
                    HoldMyBlock = AllMyCurrentCheckBlocks(ThisAbility.CollectionKey)
                Else
                    If HoldThisUnmatched.Count > 0 Then
                        ' Reuses the most recently removed block instead of creating a new one. It
                        ' needs no new handlers, since they were attached at creation.
                        HoldMyBlock = HoldThisUnmatched(HoldThisUnmatched.Count)
                        HoldThisUnmatched.Remove(HoldThisUnmatched.Count)
                        HoldMyBlock.lblTicker.Text = ""
                    Else
                        HoldMyBlock = New MiserCheckBlock
                        AddHandler HoldMyBlock.CountsChanged, AddressOf UserChangedUses
                        AddHandler HoldMyBlock.SettingsChanged, AddressOf SettingsChanged
                    End If

                    Me.flowPanel.Controls.Add(HoldMyBlock)
                    ' Keyed by CollectionKey so the Contains check finds it on the next refresh.
                    ' Adding the same key twice would throw.
                    AllMyCurrentCheckBlocks.Add(HoldMyBlock, ThisAbility.CollectionKey)
                End If

                'At this point, HoldMyBlock contains a checkblock that needs
                'to be filled with the data from our ability
                HoldMyBlock.Font = Me.Font

                ' Fonts above 10 points switch the block to larger tick boxes.
                If Me.Font.Size > 10 Then
                    HoldMyBlock.UseLargerBoxes = True
                Else
                    HoldMyBlock.UseLargerBoxes = False
                End If

                HoldMyBlock.AutoSize = True

                HoldMyBlock.Visible = True
                HoldMyBlock.Tag = ThisAbility
                HoldMyBlock.SolverTrait = Owner
                HoldMyBlock.NumberOfSections = count
                HoldMyBlock.GroupBy = 5
                HoldMyBlock.Uses = uses
                ' Sections and uses are set before the saved ticks are restored into the block.
                HoldMyBlock.SetUsedBySections(MyString)

                ' The ability name is added only when the owner has more than one mode and the
                ' name is not empty.
                If Owner.Modes.Count = 1 Then
                    HoldMyBlock.Text = Owner.FullNameTL
                ElseIf (ThisAbility.Name <> "") Then
                    HoldMyBlock.Text = Owner.FullNameTL & " [" & ThisAbility.Name & "]"
                Else
                    HoldMyBlock.Text = Owner.FullNameTL
                End If

                HoldMyBlock.BackColor = Color.White
                MySolver = ThisAbility.TagItem("uses_settings")
                HoldMyBlock.SetSettingsFromTags(MySolver)
            End If
        Next
        flowPanel.ResumeLayout()

        ' Widths are fixed after layout resumes so the new blocks are included.
        FixSizes()

        For Each HoldMyBlock In HoldThisUnmatched
            RemoveHandler HoldMyBlock.CountsChanged, AddressOf UserChangedUses
            RemoveHandler HoldMyBlock.SettingsChanged, AddressOf SettingsChanged
            HoldMyBlock.Dispose()
        Next

        If HoldThisUnmatched.Count > 5 Then
            HoldThisUnmatched.Clear()
        End If
    End Sub

    Private Sub FixSizes()
        Dim HoldMyBlock As MiserCheckBlock

        If MyAutoSize Then
            For Each HoldMyBlock In AllMyCurrentCheckBlocks
                ' When auto-sizing, the panel grows to fit, so the full width is used. Otherwise
                ' ClientSize leaves room for a vertical scrollbar.
                HoldMyBlock.Width = flowPanel.Size.Width - flowPanel.Margin.Left - flowPanel.Margin.Right
            Next
            ' Changing Height resizes the docked panel, which raises ClientSizeChanged and runs
            ' FixSizes again. This stops once the height no longer changes.
            Me.Height = DesiredHeight()
        Else
            For Each HoldMyBlock In AllMyCurrentCheckBlocks
                HoldMyBlock.Width = flowPanel.ClientSize.Width - flowPanel.Margin.Left - flowPanel.Margin.Right
            Next
        End If
    End Sub

    Private Sub UserChangedUses(ByVal sender As System.Windows.Forms.Control)
        Dim ChangedBlock As MiserCheckBlock
        Dim MyAbility As GCA5Engine.Mode
        ChangedBlock = CType(sender, MiserCheckBlock)

        If ChangedBlock.Tag Is Nothing Then
            GCA5Engine.modUIAssistance.Notify("We got an event from an unhooked MiserCheckBlock")
        Else
            'These settings are never really 'false', so we don't need to store information on when they are 
            'empty, just those special occasions when they might need to be filled
            MyAbility = CType(ChangedBlock.Tag, GCA5Engine.Mode)
            ' Stores the ticks as text on the ability so they are restored the next time the form
            ' is refreshed.
            MyAbility.TagItem("uses_used") = ChangedBlock.GetUsedBySections()
        End If
    End Sub

    Private Sub SettingsChanged(ByVal sender As System.Windows.Forms.Control)
        Dim ChangedBlock As MiserCheckBlock
        Dim MyAbility As GCA5Engine.Mode
        ChangedBlock = CType(sender, MiserCheckBlock)

        If ChangedBlock.Tag Is Nothing Then
            GCA5Engine.modUIAssistance.Notify("We got an event from an unhooked MiserCheckBlock")
        Else
            MyAbility = CType(ChangedBlock.Tag, GCA5Engine.Mode)
            ' A settings change also saves the current ticks.
            MyAbility.TagItem("uses_settings") = ChangedBlock.GetSettingsTags
            MyAbility.TagItem("uses_used") = ChangedBlock.GetUsedBySections()
        End If
    End Sub

    'we need methods which fill the myItems variable with 
    'AbilityFocus.Abilities if there are one or more
    'A method to fill it from the SelectedItems collection, a method
    'to fill it from a GCATrait

    Private Sub SetMyItemsFromSelectedItems(ByVal SelectedItems As GCA5Engine.SortedTraitCollection)
        Dim Ability As GCA5Engine.Mode
        Dim MyAbilities As GCA5Engine.ModeManager
        Dim SingleTrait As GCA5Engine.GCATrait

        MyItems.Clear()
        If SelectedItems Is Nothing Then Exit Sub
        If SelectedItems.Count = 0 Then Exit Sub

        For Each SingleTrait In SelectedItems
            ' Only modes that carry a "uses" tag are listed.
            MyAbilities = SingleTrait.Modes.AllModesWithTag("uses")
            If MyAbilities.Count > 0 Then
                For Each Ability In MyAbilities
                    ' Adding the same CollectionKey twice raises an error.
                    MyItems.Add(Ability, Ability.CollectionKey)
                Next
            End If
        Next
    End Sub

    Private Sub SetMyItemsFromSelectedTrait(ByVal Trait As GCA5Engine.GCATrait)
        Dim Ability As GCA5Engine.Mode
        Dim MyAbilities As GCA5Engine.ModeManager

        MyItems.Clear()
        If Trait Is Nothing Then Exit Sub

        MyAbilities = Trait.Modes.AllModesWithTag("uses")
        If MyAbilities.Count > 0 Then
            For Each Ability In MyAbilities
                MyItems.Add(Ability, Ability.CollectionKey)
            Next
        End If

    End Sub

End Class
