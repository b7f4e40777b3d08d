' Shows one PartyConsoleCharacterBlock per card of a GMConsoleManager in a flow panel, linking
' each card to its block through the card's CurrentControl. Setting ConsoleManager runs
' RebuildForm, which disposes blocks whose cards are gone, creates blocks for cards without one,
' then mirrors DisplayConfig onto the toolbar. Blocks are only created once SetDisplayConfig has
' supplied a ConfigDisplay, because AddMissingCards, RefreshForm and SetFlow exit while it is
' Nothing. Toolbar handlers write flow settings into DisplayConfig and apply them with SetFlow.
' Block events are routed back to the manager, after which ResetDisplayOrder re-sorts the panel to
' match the card list.
Imports GCA5Engine

Public Class PartyConsole
    ''' <summary>
    ''' Drag-to-pan state: set on mouse down, cleared on mouse up; the X and Y fields hold the last
    ''' pointer position, not the original press point.
    ''' </summary>
    Private m_Flow_MouseDown As Boolean
    Private m_Flow_MouseDownX As Integer
    Private m_Flow_MouseDownY As Integer

    ''' <summary>
    ''' True while RefreshForm sets the toolbar, so the toolbar handlers ignore those changes
    ''' instead of writing them back into DisplayConfig.
    ''' </summary>
    Private Refreshing As Boolean = False

    Private DisplayConfig As ConfigDisplay

    Private MyConsoleManager As GMConsoleManager

    Public Property ConsoleManager() As GMConsoleManager
        Get
            Return MyConsoleManager
        End Get
        Set(ByVal value As GMConsoleManager)
            MyConsoleManager = value
            ' Assigning a manager immediately syncs the panel's blocks with its cards.
            Me.RebuildForm()
        End Set
    End Property

    Private Sub PartyConsole_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged

    End Sub

    Private Sub toolbitPartyConsoleWrap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPartyConsoleWrap.Click
        ' Ignores the change RefreshForm makes when it shows the current setting.
        If Me.Refreshing Then Exit Sub
        If Me.DisplayConfig.PartyFlowWrap = True Then
            Me.DisplayConfig.PartyFlowWrap = False
        Else
            Me.DisplayConfig.PartyFlowWrap = True
        End If
        If Me.DisplayConfig.PartyFlowWrap Then
            Me.toolbitPartyConsoleWrap.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
        Else
            Me.toolbitPartyConsoleWrap.Image = New Bitmap(My.Resources.alpha_24_checkbox_clear)
        End If
        Me.SetFlow()
    End Sub

    Private Sub toolcomboPartyConsoleFlowDirection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolcomboPartyConsoleFlowDirection.SelectedIndexChanged
        If Me.Refreshing Then Exit Sub
        If Me.toolcomboPartyConsoleFlowDirection.SelectedIndex < 0 Then Exit Sub
        ' Combo index 0 means LeftToRight; every other index becomes TopDown, matching the two
        ' cases RefreshForm writes.
        Select Case Me.toolcomboPartyConsoleFlowDirection.SelectedIndex
            Case 0
                Me.DisplayConfig.PartyFlowDirection = FlowDirection.LeftToRight
            Case Else
                Me.DisplayConfig.PartyFlowDirection = FlowDirection.TopDown
        End Select
        Me.SetFlow()
    End Sub

    Private Sub flowConsole_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flowConsole.MouseDown
        m_Flow_MouseDown = True
        m_Flow_MouseDownX = e.X
        m_Flow_MouseDownY = e.Y
    End Sub

    ''' <summary>
    ''' Pans the panel while the button is held, moving the scroll position by the pointer movement
    ''' since the previous move event.
    ''' </summary>
    Private Sub flowConsole_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flowConsole.MouseMove

        Dim scrollx, scrolly As Integer
        Dim flow As FlowLayoutPanel
        flow = sender

        If Me.m_Flow_MouseDown Then
            If Me.m_Flow_MouseDownX <> e.X OrElse Me.m_Flow_MouseDownY <> e.Y Then
                flow.SuspendLayout()
                ' Moving the pointer left gives a positive delta and increases the scroll value.
                scrollx = Me.m_Flow_MouseDownX - e.X
                scrolly = Me.m_Flow_MouseDownY - e.Y

                Dim xmin As Integer
                Dim xmax As Integer
                Dim ymin As Integer
                Dim ymax As Integer

                xmin = flow.HorizontalScroll.Minimum
                xmax = flow.HorizontalScroll.Maximum
                ymin = flow.VerticalScroll.Minimum
                ymax = flow.VerticalScroll.Maximum

                Dim xpos As Integer
                Dim ypos As Integer

                xpos = flow.HorizontalScroll.Value
                ypos = flow.VerticalScroll.Value


                ' Scales the delta by the ratio of content size to visible size, and the result is
                ' rounded back to Integer. Example: content 1200 wide, client 400, pointer moves
                ' 10 left, so scrollx is 10 * 3 = 30.
                scrollx = scrollx * (flow.DisplayRectangle.Width / flow.ClientRectangle.Width)
                scrolly = scrolly * (flow.DisplayRectangle.Height / flow.ClientRectangle.Height)

                xpos = xpos + scrollx
                ' Clamped to the scrollbar's range before being applied.
                If xpos > xmax Then xpos = xmax
                If xpos < xmin Then xpos = xmin

                ypos = ypos + scrolly
                If ypos > ymax Then ypos = ymax
                If ypos < ymin Then ypos = ymin


                flow.AutoScrollPosition = New System.Drawing.Point(xpos, ypos)

                ' Re-anchoring here makes the next move use only its own increment, rather than
                ' the total distance since the press.
                Me.m_Flow_MouseDownX = e.X
                Me.m_Flow_MouseDownY = e.Y

                flow.ResumeLayout()

            End If
        End If

    End Sub

    Private Sub flowConsole_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flowConsole.MouseUp
        m_Flow_MouseDown = False
    End Sub

    ''' <summary>
    ''' Removal runs before adding, so blocks of removed cards are disposed before new blocks are
    ''' created. The toolbar refresh comes last.
    ''' </summary>
    Private Sub RebuildForm()
        Me.ClearMissingCharacters()
        Me.AddMissingCards()
        Me.RefreshForm()
    End Sub

    Private Sub RefreshForm()
        ' Copies the stored display settings onto the toolbar and the explainer's visibility. It
        ' does not touch the cards.
        If Me.DisplayConfig Is Nothing Then Exit Sub
        If Me.MyConsoleManager Is Nothing Then Exit Sub
        Me.Refreshing = True
        Me.Cursor = Cursors.WaitCursor

        If UIConfig.HideConsoleExplainer Then
            Me.blockExplainer.Hide()
        Else
            Me.blockExplainer.Show()
        End If

        'FLOW DIRECTION
        Select Case Me.DisplayConfig.PartyFlowDirection
            Case FlowDirection.LeftToRight
                Me.toolcomboPartyConsoleFlowDirection.SelectedIndex = 0
            Case Else
                Me.toolcomboPartyConsoleFlowDirection.SelectedIndex = 1
        End Select

        'FLOW WRAP
        If Me.DisplayConfig.PartyFlowWrap Then
            Me.toolbitPartyConsoleWrap.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
        Else
            Me.toolbitPartyConsoleWrap.Image = New Bitmap(My.Resources.alpha_24_checkbox_clear)
        End If

        Me.Refreshing = False
        Me.Cursor = Cursors.Default
    End Sub


#Region " Card Related Events "

    ''' <summary>
    ''' The sender is the block that raised the event. The manager reorders its Cards list, then the
    ''' panel is re-sorted to match.
    ''' </summary>
    Private Sub CardToFront(ByVal sender As Object)
        Dim mybox As PartyConsoleCharacterBlock
        Dim mydata As GMConsoleContainer

        mybox = sender
        mydata = mybox.ConsoleBlockData

        Me.MyConsoleManager.CardToFront(mydata)
        Me.ResetDisplayOrder()
    End Sub

    Private Sub CardToBack(ByVal sender As Object)
        Dim mybox As PartyConsoleCharacterBlock
        Dim mydata As GMConsoleContainer

        mybox = sender
        mydata = mybox.ConsoleBlockData

        Me.MyConsoleManager.CardToBack(mydata)
        Me.ResetDisplayOrder()
    End Sub

    Private Sub DeleteCard(ByVal sender As Object)
        Dim mybox As PartyConsoleCharacterBlock
        Dim mydata As GMConsoleContainer

        mybox = sender
        mydata = mybox.ConsoleBlockData

        ' Only Yes deletes; No and Cancel leave the card alone.
        If MsgBox("Are you sure you want to delete the card for '" & mydata.Title & "'?", MsgBoxStyle.YesNoCancel, "Delete Card?") = MsgBoxResult.Yes Then
            ' Unlinks the card from its block before the block leaves the panel.
            mydata.CurrentControl = Nothing
            Me.flowConsole.Controls.Remove(mybox)
            ' Disposal is queued so the block is destroyed only after this handler, raised from
            ' that block, has returned.
            Me.BeginInvoke(New MethodInvoker(AddressOf mybox.Dispose))
            Me.flowConsole.PerformLayout()
            Me.MyConsoleManager.RemoveCard(mydata)
        End If

    End Sub

    ''' <summary>
    ''' The dialog edits a fresh DuplicationRules. A cancel leaves everything unchanged. Otherwise
    ''' the manager adds the copy, AddMissingCards builds its block and ResetDisplayOrder places it.
    ''' </summary>
    Private Sub DuplicateCard(ByVal sender As Object)
        Dim frmDuplicate As frmDuplicatePartyCard
        Dim mybox As PartyConsoleCharacterBlock
        Dim mydata As GMConsoleContainer
        Dim myrules As DuplicationRules

        mybox = sender
        mydata = mybox.ConsoleBlockData
        myrules = New GCA5Engine.DuplicationRules
        frmDuplicate = New frmDuplicatePartyCard
        If frmMain.DisplayConfig.InTabletMode Then frmDuplicate.MaximizeBox = False
        frmDuplicate.Font = Me.Font
        frmDuplicate.DuplicationRules = myrules
        frmDuplicate.ShowDialog(frmMain)
        If frmDuplicate.Canceled Then
            frmDuplicate.Dispose()
            Exit Sub
        End If
        myrules = frmDuplicate.DuplicationRules
        frmDuplicate.Dispose()
        Me.MyConsoleManager.DuplicateCard(mydata, myrules, True)
        Me.AddMissingCards()
        Me.ResetDisplayOrder()
    End Sub


#End Region

    Private Sub ClearMissingCharacters()
        If Me.MyConsoleManager Is Nothing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        'REMOVE CONTROLS WHOSE CONTAINERS ARE MISSING
        If Me.MyConsoleManager.Cards.Count = 0 Then
            ' Disposing a control removes it from the panel, so index 0 always names the next
            ' remaining block.
            Do While Me.flowConsole.Controls.Count > 0
                Me.flowConsole.Controls(0).Dispose()
            Loop
            Me.flowConsole.Controls.Clear()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Blocks are gathered first and removed afterwards, so the panel's Controls collection is
        ' not changed while it is being enumerated.
        Dim MissingControls As New Collection
        Dim mycurrent As PartyConsoleCharacterBlock

        ' Each control in the panel is cast to PartyConsoleCharacterBlock, so the panel is
        ' expected to hold only blocks.
        For Each mycurrent In Me.flowConsole.Controls
            If Me.MyConsoleManager.ContainsCard(mycurrent.ConsoleBlockData) Then
            Else
                MissingControls.Add(mycurrent)
            End If
        Next

        Dim MissingControl As PartyConsoleCharacterBlock

        For Each MissingControl In MissingControls
            ' Breaks the link in both directions before disposing.
            MissingControl.ConsoleBlockData.CurrentControl = Nothing
            MissingControl.ConsoleBlockData = Nothing
            Me.flowConsole.Controls.Remove(MissingControl)
            MissingControl.Dispose()
        Next

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Creates a block only for cards whose CurrentControl is Nothing, so calling this again adds
    ''' no duplicates. Layout is suspended while blocks are added.
    ''' </summary>
    Private Sub AddMissingCards()
        If Me.DisplayConfig Is Nothing Then Exit Sub
        If Me.MyConsoleManager Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Me.flowConsole.SuspendLayout()

        Dim mychar As PartyConsoleCharacterBlock
        mychar = Nothing

        'ADD NEW CONTROLS FOR ANY MISSING CARDS
        Dim CurrentCard As GMConsoleContainer

        If Me.MyConsoleManager.Cards.Count > 0 Then
            For Each CurrentCard In Me.MyConsoleManager.Cards
                If CurrentCard.CurrentControl Is Nothing Then
                    mychar = New PartyConsoleCharacterBlock
                    mychar.ConsoleBlockData = CurrentCard

                    AddHandler mychar.DuplicateMe, AddressOf DuplicateCard
                    AddHandler mychar.DeleteMe, AddressOf DeleteCard
                    AddHandler mychar.SendCardToFront, AddressOf CardToFront
                    AddHandler mychar.SendCardToBack, AddressOf CardToBack

                    Me.flowConsole.Controls.Add(mychar)
                    ' Recording the block on the card is what marks the card as present on later
                    ' passes.
                    CurrentCard.CurrentControl = mychar
                End If
            Next
        End If

        ' mychar ends as the last block created, so the panel scrolls to the newest card.
        If mychar IsNot Nothing Then
            flowConsole.ScrollControlIntoView(mychar)
        End If

        Me.flowConsole.ResumeLayout()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies the stored wrap and direction to the panel and lays it out again.
    ''' </summary>
    Private Sub SetFlow()
        If Me.DisplayConfig Is Nothing Then Exit Sub
        flowConsole.WrapContents = DisplayConfig.PartyFlowWrap
        flowConsole.FlowDirection = DisplayConfig.PartyFlowDirection
        flowConsole.PerformLayout()
    End Sub

    ''' <summary>
    ''' Each SendToBack moves a block to the end of the Controls order, so the last card sent ends
    ''' last. For cards A, B, C the panel ends ordered A, B, C. Every card must already have a
    ''' CurrentControl.
    ''' </summary>
    Private Sub ResetDisplayOrder()
        Dim ControlCard As GMConsoleContainer
        Dim ctl As Control

        For Each ControlCard In Me.MyConsoleManager.Cards
            ctl = ControlCard.CurrentControl
            ctl.SendToBack()
        Next

    End Sub

    ''' <summary>
    ''' Stores the settings and applies the flow. Rebuild refreshes the existing blocks but does not
    ''' add or remove any.
    ''' </summary>
    Public Sub SetDisplayConfig(ByVal NewDisplayConfig As ConfigDisplay)
        Me.DisplayConfig = NewDisplayConfig
        Me.SetFlow()
        Me.Rebuild()
    End Sub

#Region " Public Sub UpdateYourDirtyItems() "
    ''' <summary>
    ''' Forwards the refresh to each block in the panel; controls of other types are skipped.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        Dim bx As PartyConsoleCharacterBlock
        Dim ctl As Control

        For Each ctl In Me.flowConsole.Controls
            If TypeOf ctl Is PartyConsoleCharacterBlock Then
                bx = ctl
                bx.UpdateYourDirtyItems()
            End If
        Next
    End Sub
#End Region

#Region " Rebuild "
    Public Sub Rebuild()

        Dim bx As PartyConsoleCharacterBlock
        Dim ctl As Control

        Me.flowConsole.SuspendLayout()

        For Each ctl In Me.flowConsole.Controls
            If TypeOf ctl Is PartyConsoleCharacterBlock Then
                bx = ctl
                bx.Rebuild()
            End If
        Next

        Me.flowConsole.ResumeLayout()

    End Sub
#End Region


    ''' <summary>
    ''' Any change of the checkbox hides the explainer and stores the choice. RefreshForm later
    ''' reads that choice to keep the explainer hidden.
    ''' </summary>
    Private Sub chkExplainer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExplainer.CheckedChanged
        blockExplainer.Hide()
        UIConfig.HideConsoleExplainer = True
    End Sub


End Class
