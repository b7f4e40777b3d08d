Imports GCA5Engine
Public Class PartyConsoleAttributesBlock
    Private MyChar As GCACharacter
    Private MyConsoleBlockData As GMConsoleContainer
    Private MyColorProfile As New BoxSettingsTraits
    ''' <summary>
    ''' AdjustLayout holds this True while it rewrites the display and resets both adjust fields. A
    ''' Validated arriving then is ignored, so the rewrite is never taken as an entry.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Raised when one of the HP/FP adjustments has been made.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Public Event AdjustmentMade(ByVal sender As Object)
    Public Event RaiseError(ByVal ErrorMsg As String, ByVal sender As Object)
    Public Event ClearError(ByVal ErrorMsg As String)
    Private MyErrors As New Collection

    ''' <summary>
    ''' Get/Set the object referenced by this block
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConsoleBlockData() As GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GMConsoleContainer)
            ' Each new block starts with no recorded errors. Assigning Nothing stops here, leaving
            ' the previous character and colors in place.
            MyErrors = New Collection
            MyConsoleBlockData = value
            If MyConsoleBlockData Is Nothing Then Exit Property
            With MyConsoleBlockData
                MyChar = .Character
            End With
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(1)
            AdjustLayout()
        End Set
    End Property

    Private MyTitle As String = "Attributes"
    ''' <summary>
    ''' Get/set the visible title of this block.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property
    Public Property ShadeAltLines As Boolean = True

    Dim MyBorderWidth As Integer = 3
    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            AdjustLayout()
        End Set
    End Property

    Dim MyExtraBottomPadding As Integer = 1
    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
            AdjustLayout()
        End Set
    End Property
    Public Property DesiredSize As New Size(0, 0)

    Private Sub PartyConsoleAttributesBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub PartyConsoleAttributesBlock_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub
    ''' <summary>
    ''' Pulls new values out of txtAdjustHP or txtAdjustFP and adds them to this block's Adjustment content. Etc.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AdjustmentText_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdjustHP.Validated, txtAdjustFP.Validated
        ' ConsoleBlockData must be set before any non-zero entry is validated, since the
        ' adjustment is handed to it.
        If Refreshing Then Exit Sub
        Dim intAdjust As Integer = 0
        Dim strAdjust As String = ""
        Dim Adjustment As New GMConsoleAdjustment
        Dim tb As TextBox
        'If it doesn't appear to be a valid number, don't mess with it. 
        If Not ValidAmount(sender) Then Exit Sub
        tb = CType(sender, TextBox)
        strAdjust = tb.Text
        intAdjust = CInt(strAdjust)
        ' Zero is the resting value after every refresh, so leaving an untouched field applies
        ' nothing and raises no event.
        If intAdjust = 0 Then Exit Sub
        ' The sign picks the field and is kept: a loss of 4 stores -4 in HPminus or FPminus, not
        ' 4.
        If intAdjust < 0 Then
            'This is HP loss
            If tb.Name = "txtAdjustHP" Then
                Adjustment.HPminus = intAdjust
            Else
                'Must be FP loss
                Adjustment.FPminus = intAdjust
            End If
        ElseIf intAdjust > 0 Then
            If tb.Name = "txtAdjustHP" Then
                'This is HP gain
                Adjustment.HPplus = intAdjust
            Else
                'Must be FP gain
                Adjustment.FPplus = intAdjust
            End If
        End If
        'Add this adjustment to the current set-to-be-applied adjustment object
        MyConsoleBlockData.ApplyAdjustment(Adjustment)
        'Update the header with cumulative adjustment 
        AdjustLayout()
        RaiseEvent AdjustmentMade(Me)
    End Sub

    Private Sub EnterTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdjustHP.Enter, txtAdjustFP.Enter
        Dim tb As TextBox
        tb = CType(sender, TextBox)
        'Set the selection to all text in the field
        tb.SelectionStart = 0
        ' Selecting the whole text lets a typed entry replace the 0 instead of being appended to
        ' it.
        tb.SelectionLength = tb.Text.Length
    End Sub

    Private Sub LeaveTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdjustHP.Leave, txtAdjustFP.Leave

        ' Late-bound call. An empty color returns the box to its default background.
        sender.backcolor = Nothing
    End Sub

    Private Sub AdjustLayout()
        Dim ControlWidth As Integer
        Refreshing = True
        pnlSurface.Padding = New Padding(MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)
        If MyColorProfile IsNot Nothing Then
            With lblHeader
                .BackColor = MyColorProfile.TitleBackColor
                .ForeColor = MyColorProfile.TitleForeColor
            End With
            pnlSurface.BackColor = MyColorProfile.BorderColor
        End If

        lblHeader.Text = MyTitle

        'Pull data
        If MyChar IsNot Nothing Then
            'refresh the combined Reactions value
            Dim ReactionName As String
            Dim ReactionItem As GCATrait
            Dim ReactionValue As Integer
            Dim ReactionText As String
            ReactionName = "Unappealing"
            ReactionItem = MyChar.ItemByNameAndExt(ReactionName, 1, 0)
            ReactionText = ""
            ' Without a bonus list the trait counts as level 0. Unappealing fills the left side
            ' and Appealing the right, so syslevels of -2 and 3 read "-2/+3".
            If ReactionItem IsNot Nothing AndAlso ReactionItem.TagItem("bonuslist") <> "" Then
                ReactionValue = CInt(ReactionItem.TagItem("syslevels"))
                If ReactionValue >= 0 Then
                    ReactionText &= "+" & ReactionValue
                Else
                    'Must already have leading minus
                    ReactionText &= ReactionValue
                End If
            Else
                ReactionText &= "+0"
            End If
            ReactionName = "Appealing"
            ReactionItem = MyChar.ItemByNameAndExt(ReactionName, 1, 0)
            'If there is no base score, don't show the options
            If ReactionItem IsNot Nothing AndAlso ReactionItem.TagItem("bonuslist") <> "" Then
                ReactionValue = CInt(ReactionItem.TagItem("syslevels"))
                If ReactionValue >= 0 Then
                    ReactionText &= "/+" & ReactionValue
                Else
                    'Must already have leading minus
                    ReactionText &= "/" & ReactionValue
                End If
            Else
                ReactionText &= "/+0"
            End If
            lblReaction.Text = ReactionText
            'Shade in the background that will be shared by all following alt lines
            lblReaction.BackColor = MyColorProfile.AltTraitBackColor
            capReaction.BackColor = MyColorProfile.AltTraitBackColor

            lblST.Text = GetStatValue("ST")
            lblDX.Text = GetStatValue("DX")
            lblIQ.Text = GetStatValue("IQ")
            lblHT.Text = GetStatValue("HT")

            lblWill.Text = GetStatValue("Will")
            lblPer.Text = GetStatValue("Perception")
            lblSpeed.Text = GetStatValue("Basic Speed")
            lblMove.Text = GetStatValue("Basic Move")

            'Shade in the background that will be shared by all following alt lines
            lblWill.BackColor = MyColorProfile.AltTraitBackColor
            ' Will, Per, Speed and Move share the alternate shade with Reaction. ST through HT and
            ' Dodge onward keep the panel background.
            lblPer.BackColor = MyColorProfile.AltTraitBackColor
            lblSpeed.BackColor = MyColorProfile.AltTraitBackColor
            lblMove.BackColor = MyColorProfile.AltTraitBackColor
            capWill.BackColor = MyColorProfile.AltTraitBackColor
            capPer.BackColor = MyColorProfile.AltTraitBackColor
            capSpeed.BackColor = MyColorProfile.AltTraitBackColor
            capMove.BackColor = MyColorProfile.AltTraitBackColor

            lblDodge.Text = GetStatValue("Dodge")
            lblDR.Text = GetStatValue("DR")
            Dim baseHP As String = GetStatValue("Hit Points")
            Dim baseFP As String
            Dim curHP As Integer
            Dim curFP As Integer
            If MyConsoleBlockData Is Nothing Then
                curHP = CInt(baseHP)
            Else
                curHP = MyConsoleBlockData.CurrentHP
            End If
            ' Reads "base / current", e.g. "12 / 9" after 3 HP lost. Without block data, current
            ' equals the base.
            lblHP.Text = baseHP & " / " & curHP.ToString

            baseFP = GetStatValue("Fatigue Points")
            If MyConsoleBlockData Is Nothing Then
                curFP = CInt(baseFP)
            Else
                curFP = MyConsoleBlockData.CurrentFP
            End If
            lblFP.Text = baseFP & " / " & curFP.ToString
            ' Resetting to 0 after each refresh means an entry is applied once. Validating the
            ' same field again later finds 0 and does nothing.
            txtAdjustHP.Text = 0
            txtAdjustFP.Text = 0
        End If
        'Adjust the width of the entire layout
        ControlWidth = 0
        ' With the designer layout and a 3-pixel border: 181 + 3 + 3 + 6 = 193 wide.
        ControlWidth = txtAdjustFP.Right + txtAdjustFP.Margin.Right
        ControlWidth += pnlContent.Margin.Right
        ControlWidth += pnlSurface.Padding.Horizontal

        'Set height of the entire layout
        Dim newDesiredSize As Size
        newDesiredSize = New Size(ControlWidth, txtAdjustFP.Bottom + pnlContent.Margin.Bottom)
        ' pnlContent.Top adds the header height. With the designer layout and a 3-pixel border:
        ' 286 + 3 + 22 + 6 = 317 high.
        newDesiredSize = New Size(ControlWidth, newDesiredSize.Height + pnlContent.Top + pnlSurface.Padding.Vertical)

        DesiredSize = New Size(newDesiredSize.Width, newDesiredSize.Height)
        pnlSurface.ClientSize = New Size(pnlSurface.ClientSize.Width, DesiredSize.Height)
        ' Setting ClientSize raises SizeChanged, which runs this method again. That pass computes
        ' the same size, so it stops there.
        Me.ClientSize = New Size(pnlSurface.Width, pnlSurface.Height + MyExtraBottomPadding)
        Refreshing = False
    End Sub

    ''' <summary>
    ''' Return the current value of the trait (stat) whose name is passed as an argument. Return "%error" if trait name not found.
    ''' </summary>
    ''' <param name="StatName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStatValue(ByVal StatName As String) As String
        Dim MyTrait As GCATrait
        MyTrait = MyChar.ItemByNameAndExt(StatName, 1, 0)
        If MyTrait Is Nothing Then
            Return ("%error")
        End If
        Return MyTrait.Score.ToString
    End Function

    Private Function ValidAmount(ByVal sender As Object) As Boolean
        Dim amountText As String = ""
        Dim errorID As String = ""
        Dim tb As TextBox
        Dim currentAdjustment As Integer = 0
        Dim bolReturnValue As Boolean = True

        '-----------------------------------
        'Evaluate passed value from sender
        '-----------------------------------
        'Determine what sort of text field we're working with.
        Select Case sender.name
            Case "txtAdjustHP"
                errorID = "HP: Entered value was not a valid number."
            Case "txtAdjustFP"
                errorID = "FP: Entered value was not a valid number."
        End Select

        tb = CType(sender, TextBox)
        amountText = tb.Text

        If NotValidNumber(amountText) Then
            'This is not a valid number amount
            'Don't add it yet if it's already captured
            If Not MyErrors.Contains(errorID) Then
                ' Errors are keyed by the message itself. The Contains check is needed because
                ' adding a duplicate key to a Collection throws.
                MyErrors.Add(errorID, errorID)
            End If
            RaiseEvent RaiseError(errorID, sender)
            bolReturnValue = False
        Else
            'This number is valid. If it was already an error, it isn't anymore. 
            If MyErrors.Contains(errorID) Then
                MyErrors.Remove(errorID)
            End If
            ' ClearError is raised for every valid entry, whether or not an error was recorded.
            RaiseEvent ClearError(errorID)
        End If
        Return bolReturnValue
    End Function

    ''' <summary>
    ''' Returns True if the provided text is not a valid whole number, else False.
    ''' </summary>
    ''' <param name="NumberText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function NotValidNumber(ByVal NumberText As String) As Boolean
        Dim testInt As Integer
        'If not a number, don't try to convert it
        If Not IsNumeric(NumberText) Then Return True
        Try
            testInt = CInt(NumberText)
        Catch ex As Exception
            testInt = 0
        End Try
        ' Rejects text that CInt would round or cannot hold. "7" passes (7 = 7). "2.5" fails,
        ' since CInt gives 2 and Val gives 2.5. A value beyond Integer range makes CInt throw,
        ' which leaves 0, so it fails against Val.
        If testInt = Val(NumberText) Then Return False
        Return True
    End Function

    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub
    Public Sub Rebuild()
        AdjustLayout()
    End Sub
End Class
