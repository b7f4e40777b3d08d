''' <summary>
''' Hosts four buttons for working on a character entry (edit, modifiers, increment and decrement)
''' and re-raises each button's click as its own event, so the container handles the actions. The
''' button order and whether the modifiers button shows text are stored in modFuncs.UIConfig. The
''' context menu and CheckButtonOrder write those settings through the private properties.
''' ReorderButtons runs from those setters and on every Layout, and it compares the config with the
''' cached fields pButtonOrder and pShowModsText before it changes anything. When the arrangement or
''' the modifiers text mode changes, it raises ButtonOrderChanged so a host can react to the new
''' order or size.
''' </summary>
Public Class usrCharacterEditTools
    Public Event EditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ModifiersButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event IncrementButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DecrementButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' ReorderButtons raises this with the control itself as sender, both after a reorder and when
    ''' only the modifiers text mode has changed.
    ''' </summary>
    Public Event ButtonOrderChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' These cached copies hold the config values last applied. Only ReorderButtons updates them,
    ''' which is how it tells a new setting from one it has already applied.
    ''' </summary>
    Private pShowModsText As Boolean = False
    Private pButtonOrder As Integer = OrderButtons.EditDecIncMods
    ''' <summary>
    ''' Holds the four buttons in the current arrangement, index 0 first. ReorderButtons fills it
    ''' only when it applies an order that differs from the cached one.
    ''' </summary>
    Private pButtons(3) As Button

    ''' <summary>
    ''' Each member lists the buttons in the order ReorderButtons puts them into pButtons. The menu
    ''' items toolbitBO0 to toolbitBO7 map to these members in declaration order.
    ''' </summary>
    Public Enum OrderButtons
        EditDecIncMods
        EditIncDecMods
        EditModsDecInc
        EditModsIncDec
        DecEditIncMods
        IncEditDecMods
        DecIncEditMods
        IncDecEditMods
    End Enum

#Region "Properties"
    ''' <summary>
    ''' The setter only writes the config and calls ReorderButtons, leaving pButtonOrder for
    ''' ReorderButtons to update. Setting the field here first would make ReorderButtons see no
    ''' change and skip the reorder.
    ''' </summary>
    Private Property ButtonDisplayOrder() As OrderButtons
        Set(ByVal value As OrderButtons)
            modFuncs.UIConfig.CharacterEditToolsButtonOrder = value
            ReorderButtons()
        End Set
        Get
            Return pButtonOrder
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as ButtonDisplayOrder: the config is written and ReorderButtons detects the
    ''' change by comparing it with pShowModsText.
    ''' </summary>
    Private Property ButtonModifiersShowText() As Boolean
        Set(ByVal value As Boolean)
            modFuncs.UIConfig.CharacterEditToolsShowModsText = value
            ReorderButtons()
        End Set
        Get
            Return pShowModsText
        End Get
    End Property

    ''' <summary>
    ''' These four properties pass straight through to each button's Enabled state, so the host can
    ''' disable an action without touching the button itself.
    ''' </summary>
    Public Property ButtonEditEnabled() As Boolean
        Get
            Return Me.btnEdit.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnEdit.Enabled = value
        End Set
    End Property
    Public Property ButtonModifiersEnabled() As Boolean
        Get
            Return Me.btnModifiers.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnModifiers.Enabled = value
        End Set
    End Property
    Public Property ButtonIncrementEnabled() As Boolean
        Get
            Return Me.btnIncrement.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnIncrement.Enabled = value
        End Set
    End Property
    Public Property ButtonDecrementEnabled() As Boolean
        Get
            Return Me.btnDecrement.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnDecrement.Enabled = value
        End Set
    End Property

#End Region


#Region "Edit/Gear/Increment/Decrement"
    Private Loading As Boolean = False
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        RaiseEvent EditButtonClick(sender, e)
    End Sub
    Private Sub btnDecrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecrement.Click
        RaiseEvent DecrementButtonClick(sender, e)
    End Sub
    Private Sub btnIncrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncrement.Click
        RaiseEvent IncrementButtonClick(sender, e)
    End Sub
    Private Sub btnModifiers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModifiers.Click
        RaiseEvent ModifiersButtonClick(sender, e)
    End Sub
    ''' <summary>
    ''' Running on each Layout means a value changed in UIConfig from elsewhere is applied the next
    ''' time the control lays out.
    ''' </summary>
    Private Sub usrCharacterEditTools_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ReorderButtons()
    End Sub
    Private Sub ReorderButtons()
        Dim ShowModsText As Boolean, ShowModsChanged As Boolean = False
        ' The comparison must happen before pShowModsText is overwritten below, otherwise a change
        ' in text mode could never be detected.
        If pShowModsText <> modFuncs.UIConfig.CharacterEditToolsShowModsText Then
            ShowModsChanged = True
        End If

        pShowModsText = modFuncs.UIConfig.CharacterEditToolsShowModsText
        ShowModsText = modFuncs.UIConfig.CharacterEditToolsShowModsText

        If ShowModsText Then
            btnModifiers.Text = "Modifiers..."
            btnModifiers.ImageAlign = ContentAlignment.MiddleLeft
            btnModifiers.TextAlign = ContentAlignment.MiddleCenter
        Else
            ' Without text, the modifiers button takes the decrement button's size so the
            ' icon-only button matches it. The text branch sets no size.
            btnModifiers.Text = ""
            btnModifiers.Size = btnDecrement.Size
            btnModifiers.ImageAlign = ContentAlignment.MiddleCenter
        End If
        ' When the order is unchanged, the method returns early and raises ButtonOrderChanged only
        ' if the text mode flipped. The cached field starts at EditDecIncMods, so if the config
        ' already holds that value, pButtons is never filled and the buttons keep their existing
        ' z-order.
        If pButtonOrder = modFuncs.UIConfig.CharacterEditToolsButtonOrder Then
            If ShowModsChanged Then
                RaiseEvent ButtonOrderChanged(Me, New EventArgs)
            End If
            Return
        End If
        pButtonOrder = modFuncs.UIConfig.CharacterEditToolsButtonOrder

        Select Case pButtonOrder
            Case OrderButtons.EditIncDecMods
                pButtons(0) = btnEdit
                pButtons(1) = btnIncrement
                pButtons(2) = btnDecrement
                pButtons(3) = btnModifiers
            Case OrderButtons.EditModsDecInc
                pButtons(0) = btnEdit
                pButtons(1) = btnModifiers
                pButtons(2) = btnDecrement
                pButtons(3) = btnIncrement
            Case OrderButtons.EditModsIncDec
                pButtons(0) = btnEdit
                pButtons(1) = btnModifiers
                pButtons(2) = btnIncrement
                pButtons(3) = btnDecrement
            Case OrderButtons.DecEditIncMods
                pButtons(0) = btnDecrement
                pButtons(1) = btnEdit
                pButtons(2) = btnIncrement
                pButtons(3) = btnModifiers
            Case OrderButtons.IncEditDecMods
                pButtons(0) = btnIncrement
                pButtons(1) = btnEdit
                pButtons(2) = btnDecrement
                pButtons(3) = btnModifiers
            Case OrderButtons.DecIncEditMods
                pButtons(0) = btnDecrement
                pButtons(1) = btnIncrement
                pButtons(2) = btnEdit
                pButtons(3) = btnModifiers

            Case OrderButtons.IncDecEditMods
                pButtons(0) = btnIncrement
                pButtons(1) = btnDecrement
                pButtons(2) = btnEdit
                pButtons(3) = btnModifiers
            ' Covers EditDecIncMods and any value outside the enum, giving Edit, Dec, Inc, Mods.
            Case Else
                pButtons(0) = btnEdit
                pButtons(1) = btnDecrement
                pButtons(2) = btnIncrement
                pButtons(3) = btnModifiers
        End Select
        ' Each SendToBack puts that button behind the others, so after four calls the z-order runs
        ' from pButtons(0) in front to pButtons(3) at the back. For example, DecEditIncMods leaves
        ' Decrement frontmost and Modifiers backmost of the four.
        pButtons(0).SendToBack()
        pButtons(1).SendToBack()
        pButtons(2).SendToBack()
        pButtons(3).SendToBack()
        RaiseEvent ButtonOrderChanged(Me, New EventArgs)

    End Sub

    Private Sub MenuClickHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolbitButtons.Click, toolbitShowModsText.Click, toolbitBO0.Click, toolbitBO1.Click, toolbitBO2.Click, toolbitBO3.Click, toolbitBO4.Click, toolbitBO5.Click, toolbitBO6.Click, toolbitBO7.Click
        ' The handler dispatches on the sender's Name through a late-bound call. A click on
        ' toolbitButtons matches no branch and does nothing here.
        Dim SenderName As Object = sender.name


        If SenderName = "toolbitBO0" Then
            ButtonDisplayOrder = OrderButtons.EditDecIncMods
        ElseIf SenderName = "toolbitBO1" Then
            ButtonDisplayOrder = OrderButtons.EditIncDecMods
        ElseIf SenderName = "toolbitBO2" Then
            ButtonDisplayOrder = OrderButtons.EditModsDecInc
        ElseIf SenderName = "toolbitBO3" Then
            ButtonDisplayOrder = OrderButtons.EditModsIncDec
        ElseIf SenderName = "toolbitBO4" Then
            ButtonDisplayOrder = OrderButtons.DecEditIncMods
        ElseIf SenderName = "toolbitBO5" Then
            ButtonDisplayOrder = OrderButtons.IncEditDecMods
        ElseIf SenderName = "toolbitBO6" Then
            ButtonDisplayOrder = OrderButtons.DecIncEditMods
        ElseIf SenderName = "toolbitBO7" Then
            ButtonDisplayOrder = OrderButtons.IncDecEditMods
        ElseIf SenderName = "toolbitShowModsText" Then
            ' Toggles from the cached value, so it flips whatever ReorderButtons last applied.
            ButtonModifiersShowText = Not pShowModsText
        End If
    End Sub
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Because it is Static, the tick image is loaded once per control instance and reused for
        ' every menu opening.
        Static TickImage As System.Drawing.Image = My.Resources.alpha_24_tick
        If pShowModsText Then
            toolbitShowModsText.Image = TickImage
        Else
            toolbitShowModsText.Image = Nothing
        End If

        ' All eight items are cleared first so that at most one is ticked. An order value outside
        ' the enum leaves none ticked.
        toolbitBO0.Image = Nothing
        toolbitBO1.Image = Nothing
        toolbitBO2.Image = Nothing
        toolbitBO3.Image = Nothing
        toolbitBO4.Image = Nothing
        toolbitBO5.Image = Nothing
        toolbitBO6.Image = Nothing
        toolbitBO7.Image = Nothing

        Select Case ButtonDisplayOrder
            Case OrderButtons.EditDecIncMods
                toolbitBO0.Image = TickImage
            Case OrderButtons.EditIncDecMods
                toolbitBO1.Image = TickImage
            Case OrderButtons.EditModsDecInc
                toolbitBO2.Image = TickImage
            Case OrderButtons.EditModsIncDec
                toolbitBO3.Image = TickImage
            Case OrderButtons.DecEditIncMods
                toolbitBO4.Image = TickImage
            Case OrderButtons.IncEditDecMods
                toolbitBO5.Image = TickImage
            Case OrderButtons.DecIncEditMods
                toolbitBO6.Image = TickImage
            Case OrderButtons.IncDecEditMods
                toolbitBO7.Image = TickImage
        End Select
    End Sub
    ''' <summary>
    ''' Lets the host push settings in. Each property is set only when it differs from the cached
    ''' field, which avoids rewriting the config and reordering needlessly. For example,
    ''' CheckButtonOrder(IncDecEditMods, pShowModsText) writes only the order; ReorderButtons then
    ''' rebuilds pButtons as Inc, Dec, Edit, Mods and raises ButtonOrderChanged.
    ''' </summary>
    Public Sub CheckButtonOrder(ByVal NewButtonOrder As OrderButtons, ByVal NewShowModsText As Boolean)
        If pButtonOrder <> NewButtonOrder Then
            ButtonDisplayOrder = NewButtonOrder
        End If
        If pShowModsText <> NewShowModsText Then
            ButtonModifiersShowText = NewShowModsText
        End If
    End Sub

#End Region
End Class
