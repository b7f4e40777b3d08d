' Shows one character as a card in a party console: a header with the name and buttons, optional
' attributes and attack-mode panels docked top or bottom, and a content area of block columns
' built from a GMConsoleContainer. Setting ConsoleBlockData takes the character from it and calls
' RefreshForm, which applies the title and colors, rebuilds every column and block in BuildForm,
' then calls AdjustSizing. Each built block is stored on its GMConsoleItem.CurrentControl, and
' each column panel on its GMConsoleColumn.CurrentControl. The event handlers walk those
' references to push a change made in one block to its sibling blocks. Card-level actions are
' raised as events for the host, and the Building flag keeps resize handlers quiet while the
' blocks are recreated.
Imports GCA5Engine
Public Class PartyConsoleCharacterBlock
    ''' <summary>
    ''' Each of these events passes the card itself as sender. Nothing in this class handles them,
    ''' so duplicating, deleting and reordering cards is left to whatever hosts the card.
    ''' </summary>
    Public Event DuplicateMe(ByVal sender As Object)
    Public Event DeleteMe(ByVal sender As Object)
    Public Event SendCardToFront(ByVal sender As Object)
    Public Event SendCardToBack(ByVal sender As Object)

    ''' <summary>
    ''' Set only through ConsoleBlockData. RefreshForm and BuildForm do nothing while it is Nothing.
    ''' </summary>
    Private MyChar As GCACharacter
    Private MyCurrentSize As Size
    ''' <summary>
    ''' True while BuildForm recreates the blocks. Every resize handler checks it, so adding each
    ''' new control does not trigger a resize of a half-built card.
    ''' </summary>
    Private Building As Boolean = False

    Private MyConsoleBlockData As GMConsoleContainer
    ''' <summary>
    ''' Assigning Nothing keeps the old character and blocks on screen. Only a non-Nothing value
    ''' changes the character and forces a full rebuild.
    ''' </summary>
    Public Property ConsoleBlockData() As GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GMConsoleContainer)
            MyConsoleBlockData = value
            If MyConsoleBlockData IsNot Nothing Then
                MyChar = MyConsoleBlockData.Character
                RefreshForm()
            End If
        End Set
    End Property

    ''' <summary>
    ''' These color setters change the panels directly, but RefreshForm copies the colors from
    ''' ConsoleBlockData over them. A value set here therefore lasts only until the next refresh.
    ''' </summary>
    Public Property BoxColor As Color
        Get
            Return Me.pnlSurface.BackColor
        End Get
        Set(ByVal value As Color)
            pnlSurface.BackColor = value
        End Set
    End Property

    Public Property HeaderBackColor As Color
        Get
            Return pnlHeader.BackColor
        End Get
        Set(ByVal value As Color)
            pnlHeader.BackColor = value
        End Set
    End Property
    Public Property HeaderForeColor As Color
        Get
            Return pnlHeader.ForeColor
        End Get
        Set(ByVal value As Color)
            pnlHeader.ForeColor = value
        End Set
    End Property
    Public Property ShowOptionsButton As Boolean
        Get
            Return Me.btnOptions.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.btnOptions.Visible = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' The two attribute-panel events, the header event and the card's own SizeChanged all lead to
    ''' AdjustSizing, unless a build is underway.
    ''' </summary>
    Private Sub pnlAttributes_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlAttributes.Resize
        If Building Then Exit Sub
        AdjustSizing()
    End Sub

    Private Sub pnlAttributes_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlAttributes.SizeChanged
        If Building Then Exit Sub
        AdjustSizing()
    End Sub

    Private Sub pnlHeader_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHeader.SizeChanged
        If Building Then Exit Sub
        AdjustSizing()
    End Sub

    ''' <summary>
    ''' FontChanged is raised before the card is scaled to the new font; blocks built then, already
    ''' at the new font, would be scaled a second time. So the card is sized only after the scaling,
    ''' by a rebuild.
    ''' </summary>
    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
        Scaling = True
        MyBase.OnFontChanged(e)
        Scaling = False
        RefreshForm()
    End Sub
    ''' <summary>
    ''' True only while the base OnFontChanged call is running. That call raises FontChanged, so the
    ''' FontChanged handler below runs while this flag is set.
    ''' </summary>
    Private Scaling As Boolean = False

    Private Sub PartyConsoleCharacterBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ' Gives the name label a font 1.2 times the card's size; for example, a 10 pt card font
        ' gives a 12 pt name. The old font is disposed unless it is the card's or the header's own
        ' Font object, because those are still in use elsewhere.
        Dim OldNameFont As Font = Me.lblName.Font
        Me.lblName.Font = New Font(Me.Font.Name, CSng(Me.Font.Size * 1.2))
        If OldNameFont IsNot Me.Font AndAlso OldNameFont IsNot pnlHeader.Font Then OldNameFont.Dispose()
        lblName.Height = lblName.Height + 1
        Me.Invalidate()
        RefreshForm()

    End Sub

    Private Sub PartyConsoleCharacterBlock_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Building Then Exit Sub
        AdjustSizing()
    End Sub

    ''' <summary>
    ''' The block whose loadout changed refreshes itself first. The card is then resized, since the
    ''' block's contents, and with them its size, may have changed.
    ''' </summary>
    Private Sub boxArmor_LoadoutChanged(ByVal sender As Object)
        Dim TheBox As PartyConsoleProtectionBlock = DirectCast(sender, PartyConsoleProtectionBlock)
        TheBox.UpdateYourDirtyItems()
        AdjustSizing()
    End Sub

    ''' <summary>
    ''' Same as the protection handler, for the movement block: refresh the sender, then resize the
    ''' card.
    ''' </summary>
    Private Sub boxMove_LoadoutChanged(ByVal sender As Object)
        Dim TheBox As PartyConsoleMovementBlock = DirectCast(sender, PartyConsoleMovementBlock)
        TheBox.UpdateYourDirtyItems()
        AdjustSizing()
    End Sub


    ''' <summary>
    ''' Done sends the card to the back, the same as the menu item.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        RaiseEvent SendCardToBack(Me)
    End Sub

    ''' <summary>
    ''' Only a duplicate card may be deleted. RefreshForm already disables this button for an
    ''' original card, and this check keeps the same rule if the button is clicked anyway.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If MyConsoleBlockData.IsDuplicate Then
            RaiseEvent DeleteMe(Me)
        End If
    End Sub

    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click
        ' Converts the button's location to screen coordinates through the card, then opens the
        ' menu one button-height lower so it drops down under the button.
        Dim P As Point = Me.PointToScreen(btnOptions.Location)
        Me.ContextMenuStrip1.Show(P.X, P.Y + btnOptions.Height)
    End Sub

    Private Sub OpenCardDesignerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenCardDesignerToolStripMenuItem.Click
        ' The designer works on a copy, BD. Cancelling leaves the live data untouched, and
        ' accepting copies BD back. Only an original card writes the layout into the character, so
        ' a duplicate's layout lives only in its container. A form shown with ShowDialog is not
        ' disposed on close, hence the explicit Dispose.
        Dim F As New frmPartyConsoleBlockDesigner
        If frmMain.DisplayConfig.InTabletMode Then F.MaximizeBox = False
        Dim BD As New GMConsoleContainer
        MyConsoleBlockData.CopyTo(BD)
        F.Font = Me.Font
        F.FormData = BD
        F.ShowDialog(frmMain)
        If F.Canceled = False Then
            BD.CopyTo(MyConsoleBlockData)
            If MyConsoleBlockData.IsDuplicate = False Then MyConsoleBlockData.SaveDataIntoCharacter()
            Me.RefreshForm()
        End If
        F.Dispose()
    End Sub
    Private Sub DuplicateThisCardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DuplicateThisCardToolStripMenuItem.Click
        RaiseEvent DuplicateMe(Me)
    End Sub

    Private Sub SendToBackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SendToBackToolStripMenuItem.Click
        RaiseEvent SendCardToBack(Me)
    End Sub

    Private Sub BringToFrontToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BringToFrontToolStripMenuItem.Click
        RaiseEvent SendCardToFront(Me)
    End Sub

    ''' <summary>
    ''' Saves the console data into the character, then refreshes every roll-history and trait-list
    ''' block that has a live control. Blocks with no CurrentControl are skipped.
    ''' </summary>
    Private Sub RollHistoryChanged(ByVal sender As Object)

        MyConsoleBlockData.SaveDataIntoCharacter()

        For Each Col As GMConsoleColumn In MyConsoleBlockData.Columns
            For Each CBD As GMConsoleItem In Col.Blocks
                Select Case CBD.BlockType

                    Case ConsoleBlockType.CharSheetRollHistory
                        Dim Box As New PartyConsoleRollHistoryBlock
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleRollHistoryBlock)
                            Box.UpdateYourDirtyItems()
                        End If
                    Case ConsoleBlockType.TraitList
                        Dim Box As New PartyConsoleTraitList
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleTraitList)
                            Box.UpdateYourDirtyItems()
                        End If

                End Select
            Next
        Next

    End Sub

    ''' <summary>
    ''' Wired both through Handles for the fixed attributes panel and through AddHandler for column
    ''' blocks. It saves the data, then refreshes every attribute, two-column attribute and history
    ''' block, including the one that raised the event. Adjustment blocks are deliberately left
    ''' alone by the empty case.
    ''' </summary>
    Private Sub AdjustmentMade(ByVal sender As Object) Handles AttributesBlock.AdjustmentMade
        MyConsoleBlockData.SaveDataIntoCharacter()

        For Each Col As GMConsoleColumn In MyConsoleBlockData.Columns
            For Each CBD As GMConsoleItem In Col.Blocks
                Select Case CBD.BlockType
                    Case ConsoleBlockType.CharSheetAttributes
                        Dim Box As New PartyConsoleAttributesBlock
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleAttributesBlock)
                            Box.UpdateYourDirtyItems()
                        End If
                    Case ConsoleBlockType.Attributes2Col
                        Dim Box As New PartyConsoleAttributesBlock2Col
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleAttributesBlock2Col)
                            Box.UpdateYourDirtyItems()
                        End If
                    Case ConsoleBlockType.CharSheetAdjustments

                    Case ConsoleBlockType.History
                        Dim Box As New PartyConsoleHistoryBlock
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleHistoryBlock)
                            Box.UpdateYourDirtyItems()
                        End If

                End Select
            Next
        Next
    End Sub
    ''' <summary>
    ''' Raised by trait lists after a roll. Only the roll-history blocks need refreshing, after the
    ''' data is saved into the character.
    ''' </summary>
    Private Sub RollMade(ByVal sender As Object)
        MyConsoleBlockData.SaveDataIntoCharacter()
        For Each Col As GMConsoleColumn In MyConsoleBlockData.Columns
            For Each CBD As GMConsoleItem In Col.Blocks
                Select Case CBD.BlockType

                    Case ConsoleBlockType.CharSheetRollHistory
                        Dim Box As New PartyConsoleRollHistoryBlock
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleRollHistoryBlock)
                            Box.UpdateYourDirtyItems()
                        End If

                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' Keeps all blocks in step on one trait. Every trait list is given the same selected item, and
    ''' every roll history highlights it. The trait is then wrapped in a one-item Collection for the
    ''' main form's info display.
    ''' </summary>
    Private Sub ItemSelected(ByVal SelectedItem As GCATrait, ByVal sender As Object)


        For Each Col As GMConsoleColumn In MyConsoleBlockData.Columns
            For Each CBD As GMConsoleItem In Col.Blocks
                Select Case CBD.BlockType
                    Case ConsoleBlockType.TraitList
                        Dim Box As New PartyConsoleTraitList
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleTraitList)
                            Box.SelectedItem = SelectedItem
                        End If
                    Case ConsoleBlockType.CharSheetRollHistory
                        Dim Box As New PartyConsoleRollHistoryBlock
                        If CBD.CurrentControl IsNot Nothing Then
                            Box = DirectCast(CBD.CurrentControl, PartyConsoleRollHistoryBlock)
                            Box.HighlightThisTrait = SelectedItem
                        End If

                End Select
            Next
        Next

        Dim TC As New Microsoft.VisualBasic.Collection
        TC.Add(SelectedItem)
        frmMain.InfoPrint(TC)
    End Sub

    ''' <summary>
    ''' Quietly exits until both the character and the data exist, so calls made before
    ''' ConsoleBlockData is assigned are harmless.
    ''' </summary>
    Private Sub RefreshForm()
        If MyChar Is Nothing Then Exit Sub
        If MyConsoleBlockData Is Nothing Then Exit Sub

        If MyConsoleBlockData.IsDuplicate Then
            Me.btnDelete.Enabled = True
        Else
            Me.btnDelete.Enabled = False
        End If

        ' A non-empty Title overrides the character's name. An empty Title falls back to FullName.
        If MyConsoleBlockData.Title <> "" Then
            Me.lblName.Text = MyConsoleBlockData.Title
        Else
            Me.lblName.Text = MyChar.FullName
        End If

        pnlHeader.PerformLayout()
        pnlHeader.Refresh()
        pnlHeader.ForeColor = MyConsoleBlockData.HeaderForeColor
        pnlHeader.BackColor = MyConsoleBlockData.HeaderBackColor
        pnlSurface.BackColor = MyConsoleBlockData.BoxColor
        ' BuildForm must run before AdjustSizing so that the sizing works on the new blocks rather
        ' than the disposed ones.
        BuildForm()
        AdjustSizing()
    End Sub

    ''' <summary>
    ''' Configures the two fixed panels first, then disposes and recreates every column panel and
    ''' block from MyConsoleBlockData.Columns.
    ''' </summary>
    Private Sub BuildForm()
        Building = True
        If MyConsoleBlockData Is Nothing Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Me.SuspendLayout()
        Dim maxNeededSize As Integer = 0
        Dim ReturnedControl As Control
        Dim ItemSize As Size

        ' The fixed attributes block shares the whole console data and gets no extra bottom
        ' spacing. Its panel docks at the bottom or the top as the data asks.
        If MyConsoleBlockData.ShowHorizontalAttributesBlock Then
            pnlAttributes.Visible = True
            With AttributesBlock
                .BorderWidth = MyConsoleBlockData.BlockBorderWidth
                .ExtraBottomSpacing = 0
                .ConsoleBlockData = MyConsoleBlockData
                ReturnedControl = AttributesBlock
                If MyConsoleBlockData.ShowHorizontalAttributesBlockAtBottom Then
                    pnlAttributes.Dock = DockStyle.Bottom
                Else
                    pnlAttributes.Dock = DockStyle.Top
                End If

            End With
        Else
            pnlAttributes.Visible = False
        End If
        If MyConsoleBlockData.ShowAttackModesBlock Then
            pnlAttacks.Visible = True
            With AttacksBlock
                .BorderWidth = MyConsoleBlockData.BlockBorderWidth
                .ExtraBottomSpacing = 0
                ' Unlike the attributes block, the attacks block is given only the character, not
                ' the console data.
                .Character = MyConsoleBlockData.Character
                ReturnedControl = AttacksBlock
                If MyConsoleBlockData.ShowAttackModesBlockAtBottom Then
                    pnlAttacks.Dock = DockStyle.Bottom
                Else
                    pnlAttacks.Dock = DockStyle.Top
                End If
            End With
        Else
            pnlAttacks.Visible = False
        End If


        Me.pnlContent.SuspendLayout()
        ' Disposing a child removes it from Controls, so index 0 is always the next control still
        ' present. The loop ends when the collection is empty.
        Do While pnlContent.Controls.Count > 0
            pnlContent.Controls(0).Dispose()
        Loop
        pnlContent.Controls.Clear()

        Dim EBS As Integer = 0
        Dim BW As Integer = 0

        ' Each column block gets 3 pixels of extra bottom spacing. The fixed top and bottom blocks
        ' get 0.
        EBS = 3
        For Each Col As GMConsoleColumn In MyConsoleBlockData.Columns
            ' Each column panel is docked Left and brought to the front. WinForms docks front-most
            ' controls last, so each new panel lands to the right of the earlier ones and columns
            ' appear left to right in list order.
            Dim NextPanel As New Panel
            If MyConsoleBlockData.ColumnBorders Then
                NextPanel.BorderStyle = BorderStyle.FixedSingle
            Else
                NextPanel.BorderStyle = BorderStyle.None
            End If

            NextPanel.Padding = New Padding(3)
            ' The width starts at the column's MinimumWidth, so a column is never narrower than
            ' that whatever its blocks report.
            maxNeededSize = Col.MinimumWidth
            pnlContent.Controls.Add(NextPanel)
            NextPanel.Dock = DockStyle.Left
            NextPanel.BringToFront()

            Col.CurrentControl = NextPanel

            ReturnedControl = Nothing


            For Each CBD As GMConsoleItem In Col.Blocks
                ' Cleared first so the item does not keep pointing at a control disposed above.
                CBD.CurrentControl = Nothing
                Select Case CBD.BlockType
                    Case ConsoleBlockType.CharSheetAttributes

                        Dim Box As New PartyConsoleAttributesBlock
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS
                        Box.ConsoleBlockData = MyConsoleBlockData

                        AddHandler Box.AdjustmentMade, AddressOf AdjustmentMade
                        AddHandler Box.RaiseError, AddressOf RaiseError
                        AddHandler Box.ClearError, AddressOf ClearError

                        ReturnedControl = Box
                        ' The Tag maps the control back to the GMConsoleItem it was built from.
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize

                    Case ConsoleBlockType.Attributes2Col

                        Dim Box As New PartyConsoleAttributesBlock2Col
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS
                        Box.ConsoleBlockData = MyConsoleBlockData

                        AddHandler Box.AdjustmentMade, AddressOf AdjustmentMade
                        AddHandler Box.RaiseError, AddressOf RaiseError
                        AddHandler Box.ClearError, AddressOf ClearError
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize

                    Case ConsoleBlockType.CharSheetAdjustments


                        Dim Box As New PartyConsoleAdjustmentsBlock
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS
                        Box.ConsoleBlockData = MyConsoleBlockData

                        AddHandler Box.AdjustmentMade, AddressOf AdjustmentMade
                        AddHandler Box.RaiseError, AddressOf RaiseError
                        AddHandler Box.ClearError, AddressOf ClearError
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize


                    Case ConsoleBlockType.History


                        Dim Box As New PartyConsoleHistoryBlock
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS
                        ' History blocks are raised to the item's MinimumHeight, if shorter,
                        ' before their data is attached. Roll histories below do the same.
                        If Box.Height < CBD.MinimumHeight Then Box.Height = CBD.MinimumHeight
                        Box.ConsoleBlockData = MyConsoleBlockData
                        AddHandler Box.AdjustmentMade, AddressOf AdjustmentMade
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize

                    Case ConsoleBlockType.CharSheetRollHistory

                        Dim Box As New PartyConsoleRollHistoryBlock
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS
                        If Box.Height < CBD.MinimumHeight Then Box.Height = CBD.MinimumHeight
                        Box.ConsoleBlockData = MyConsoleBlockData
                        AddHandler Box.RollHistoryChanged, AddressOf RollHistoryChanged
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize

                    Case ConsoleBlockType.Movement
                        Dim Box As New PartyConsoleMovementBlock
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS

                        ' Movement and protection blocks take the character directly. Their
                        ' LoadoutChanged events go to the handlers near the top of the class.
                        Box.Character = MyChar

                        AddHandler Box.LoadoutChanged, AddressOf boxMove_LoadoutChanged
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize

                    Case ConsoleBlockType.Protection
                        Dim Box As New PartyConsoleProtectionBlock
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS

                        Box.Character = MyChar

                        AddHandler Box.LoadoutChanged, AddressOf boxArmor_LoadoutChanged
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize
                    Case ConsoleBlockType.TraitList
                        Dim Box As New PartyConsoleTraitList
                        Box.BorderWidth = MyConsoleBlockData.BlockBorderWidth
                        Box.ExtraBottomSpacing = EBS
                        ' Which kinds of traits the list shows comes from the item's own
                        ' TraitListBlock settings.
                        Box.ListTypes = CBD.TraitListBlock.ListTypes

                        Box.ConsoleBlockData = MyConsoleBlockData
                        AddHandler Box.RollMade, AddressOf RollMade
                        AddHandler Box.ItemSelected, AddressOf ItemSelected
                        ReturnedControl = Box
                        ReturnedControl.Tag = CBD
                        NextPanel.Controls.Add(ReturnedControl)
                        ReturnedControl.Dock = DockStyle.Top
                        ItemSize = Box.DesiredSize

                End Select
                If ReturnedControl IsNot Nothing Then
                    CBD.CurrentControl = ReturnedControl
                    ' Blocks dock Top and are brought to the front, so by the same docking order
                    ' they stack downward in list order.
                    ReturnedControl.BringToFront()
                    ' For example, with MinimumWidth 150 and blocks wanting widths 120 and 200,
                    ' maxNeededSize ends at 200.
                    If ItemSize.Width > maxNeededSize Then maxNeededSize = ItemSize.Width
                End If
            Next
            pnlContent.ResumeLayout()
            If NextPanel.Controls.Count > 0 Then
                ' Adds the padding (3 + 3 = 6) and the frame, measured as the gap between the
                ' outer Bounds and the ClientSize. With max 200 and a 2-pixel frame the column is
                ' 208 wide. A column with no blocks is removed from the card.
                NextPanel.Width = maxNeededSize + NextPanel.Padding.Horizontal + (NextPanel.Bounds.Width - NextPanel.ClientSize.Width)
            Else
                pnlContent.Controls.Remove(NextPanel)
            End If
        Next
        ' The resize handlers start working again only from here on.
        Building = False
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Recomputes column widths from each block's current DesiredSize without rebuilding anything,
    ''' using the same formula as BuildForm. Columns and items without a live control are skipped.
    ''' </summary>
    Private Sub ResizeContents()
        If MyConsoleBlockData Is Nothing Then Exit Sub
        If pnlContent.Controls.Count = 0 Then Exit Sub
        Dim maxNeededSize As Integer = 0
        Dim ReturnedControl As Control
        Dim ItemSize As Size

        For Each colData As GMConsoleColumn In MyConsoleBlockData.Columns
            If colData.CurrentControl Is Nothing Then
                Continue For
            End If
            Dim TheColumnBox As Panel = DirectCast(colData.CurrentControl, Panel)

            ' As in BuildForm, the column's MinimumWidth is the floor for the computed width.
            maxNeededSize = colData.MinimumWidth

            For Each ConsoleBlockData As GMConsoleItem In colData.Blocks
                If ConsoleBlockData Is Nothing Then
                    Continue For
                End If

                If ConsoleBlockData.CurrentControl Is Nothing Then
                    Continue For
                End If
                ReturnedControl = ConsoleBlockData.CurrentControl
                Select Case ConsoleBlockData.BlockType
                    Case ConsoleBlockType.CharSheetAttributes

                        Dim box As PartyConsoleAttributesBlock = DirectCast(ReturnedControl, PartyConsoleAttributesBlock)
                        ItemSize = box.DesiredSize

                    Case ConsoleBlockType.Attributes2Col


                        Dim box As PartyConsoleAttributesBlock2Col = DirectCast(ReturnedControl, PartyConsoleAttributesBlock2Col)
                        ItemSize = box.DesiredSize

                    Case ConsoleBlockType.CharSheetAdjustments


                        Dim box As PartyConsoleAdjustmentsBlock = DirectCast(ReturnedControl, PartyConsoleAdjustmentsBlock)
                        ItemSize = box.DesiredSize


                    Case ConsoleBlockType.History

                        Dim box As PartyConsoleHistoryBlock = DirectCast(ReturnedControl, PartyConsoleHistoryBlock)
                        ItemSize = box.DesiredSize


                    Case ConsoleBlockType.Movement
                        Dim box As PartyConsoleMovementBlock = DirectCast(ReturnedControl, PartyConsoleMovementBlock)
                        ItemSize = box.DesiredSize


                    Case ConsoleBlockType.Protection
                        Dim box As PartyConsoleProtectionBlock = DirectCast(ReturnedControl, PartyConsoleProtectionBlock)
                        ItemSize = box.DesiredSize

                    Case ConsoleBlockType.TraitList
                        Dim box As PartyConsoleTraitList = DirectCast(ReturnedControl, PartyConsoleTraitList)
                        ItemSize = box.DesiredSize

                End Select
                If ItemSize.Width > maxNeededSize Then maxNeededSize = ItemSize.Width
            Next
            TheColumnBox.Width = maxNeededSize + TheColumnBox.Padding.Horizontal + (TheColumnBox.Bounds.Width - TheColumnBox.ClientSize.Width)

        Next

    End Sub
    ''' <summary>
    ''' Receives errors from the fixed attributes block through Handles and from column blocks
    ''' through AddHandler. Each change to the error list is followed by AdjustSizing.
    ''' </summary>
    Private Sub RaiseError(ByVal ErrorMsg As String, ByVal sender As Object) Handles AttributesBlock.RaiseError
        Errors.AddError(ErrorMsg, sender)
        AdjustSizing()
    End Sub
    Private Sub ClearError(ByVal ErrorMsg As String) Handles AttributesBlock.ClearError
        Errors.ClearError(ErrorMsg)
        AdjustSizing()
    End Sub


    ''' <summary>
    ''' Both public entry points do a full rebuild through RefreshForm, so every block is recreated,
    ''' not just the changed ones.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        RefreshForm()
    End Sub

    Public Sub Rebuild()
        RefreshForm()
    End Sub

End Class
