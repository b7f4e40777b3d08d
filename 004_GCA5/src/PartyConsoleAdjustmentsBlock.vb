''' <summary>
''' A user control that takes four whole-number entries (damage, fatigue, HP recovery and FP
''' recovery), checks each one when its box is validated, and on Apply packs them into one
''' GMConsoleAdjustment for the console container's ApplyAdjustment. Setting ConsoleBlockData binds
''' the character and colour profile. AdjustLayout then recolours the control, resets all four
''' entries to 0 and sizes it to fit the Apply button. ValidAmount and ApplyAdjustments share a
''' keyed error collection: while it holds any entry, Apply is disabled and ApplyAdjustments returns
''' early. RaiseError and ClearError report each field's state, and AdjustmentMade follows each
''' applied adjustment.
''' </summary>
Public Class PartyConsoleAdjustmentsBlock

    Public Event AdjustmentMade(ByVal sender As Object)
    Public Event RaiseError(ByVal ErrorMsg As String, ByVal sender As Object)
    Public Event ClearError(ByVal ErrorMsg As String)

    ''' <summary>
    ''' True only while AdjustLayout runs, so a Validated handler that arrives during a layout pass
    ''' skips validation.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Error messages, each keyed by its own text. Collection.Add throws on a duplicate key, so
    ''' callers check Contains first.
    ''' </summary>
    Private MyErrors As New Collection
    Private MyColorProfile As GCA5Engine.BoxSettingsTraits = New GCA5Engine.BoxSettingsTraits
    Private MyChar As GCA5Engine.GCACharacter
    Private MyConsoleBlockData As GCA5Engine.GMConsoleContainer
    Private MyTitle As String = "Adjustments"
    Public Property ShadeAltLines As Boolean = True

    Private MyBorderWidth As Integer = 3
    Private MyExtraBottomPadding As Integer = 1

    Public Property DesiredSize As Size = New Size(0, 0)

#Region "Set the data source"

    Public Property ConsoleBlockData() As GCA5Engine.GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GCA5Engine.GMConsoleContainer)
            ' A new data source discards earlier errors. btnApply is re-enabled only when the
            ' value is not Nothing.
            MyErrors = New Collection
            MyConsoleBlockData = value
            If MyConsoleBlockData Is Nothing Then Exit Property
            btnApply.Enabled = True
            MyChar = MyConsoleBlockData.Character
            MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.LibraryTraitColors
            AdjustLayout()
        End Set
    End Property

    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property

    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            AdjustLayout()
        End Set
    End Property

    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
            AdjustLayout()
        End Set
    End Property

#End Region

#Region "Sizing and Execuations"

    Private Sub PartyConsoleAdjustmentsBlock_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub PartyConsoleAdjustmentsBlock_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub

    Private Sub AdjustmentText_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtApplyDamage.Validated, txtApplyFatigue.Validated, txtRecoverHP.Validated, txtRecoverFP.Validated
        If Refreshing Then Exit Sub
        ' ValidAmount records or clears this field's error and sets btnApply's enabled state.
        ' Nothing further happens here.
        If Not ValidAmount(sender) Then Exit Sub
    End Sub

    Private Sub EnterTextBox(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtApplyDamage.Enter, txtApplyFatigue.Enter, txtRecoverHP.Enter, txtRecoverFP.Enter
        Dim ThisTextBox As TextBox = DirectCast(sender, TextBox)
        ' Selects the whole text on entry, so typing replaces the value, such as the default 0.
        ThisTextBox.SelectionStart = 0
        ThisTextBox.SelectionLength = ThisTextBox.Text.Length
    End Sub

    Private Sub LeaveTextBox(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtApplyDamage.Leave, txtApplyFatigue.Leave, txtRecoverHP.Leave, txtRecoverFP.Leave
        ' Setting BackColor to Nothing gives Color.Empty, so the box goes back to its inherited
        ' colour.
        sender.backcolor = Nothing
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ApplyAdjustments()
    End Sub

    Private Sub AdjustLayout()
        Refreshing = True

        Dim MyClientSize As Size

        pnlSurface.Padding = New System.Windows.Forms.Padding(Me.MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)

        'Set the major colors
        If Not MyColorProfile Is Nothing Then
            lblHeader.BackColor = MyColorProfile.TitleBackColor
            lblHeader.ForeColor = MyColorProfile.TitleForeColor
            pnlSurface.BackColor = MyColorProfile.BorderColor
        End If

        lblHeader.Text = MyTitle

        ' Every layout pass, including the one after an apply, puts all four entries back to 0.
        txtApplyDamage.Text = 0
        txtApplyFatigue.Text = 0
        txtRecoverHP.Text = 0
        txtRecoverFP.Text = 0

        'Set the Size of the contents
        MyClientSize = New Size(btnApply.Right + btnApply.Margin.Right, Me.lblHeader.Height + btnApply.Bottom + btnApply.Margin.Bottom + pnlContents.Margin.Bottom)

        'Set the Size of the surface
        Me.DesiredSize = New Size(MyClientSize.Width + Me.pnlSurface.Padding.Horizontal, MyClientSize.Height + Me.pnlSurface.Padding.Vertical)
        ' Only the height is forced here; the surface keeps its width. Example: with a border of 3
        ' and contents of 200x120, Padding.Horizontal and Padding.Vertical are each 6, so
        ' DesiredSize becomes 206x126.
        Me.pnlSurface.ClientSize = New Size(Me.pnlSurface.ClientSize.Width, Me.DesiredSize.Height)

        ' The control's height is DesiredSize plus the extra bottom spacing, so 126 + 1 = 127 with
        ' the defaults.
        Me.ClientSize = New Size(Me.ClientSize.Width, Me.DesiredSize.Height + MyExtraBottomPadding)

        Refreshing = False
    End Sub

    Private Sub ApplyAdjustments()
        Dim intValue As Integer = 0
        Dim strValue As String = ""
        Dim MyAdjustment As New GCA5Engine.GMConsoleAdjustment

        ' Any recorded field error blocks the whole apply.
        If MyErrors.Count > 0 Then Exit Sub

        strValue = txtApplyDamage.Text
        intValue = CInt(strValue)

        ' The sign of the entry is ignored: both 5 and -5 give HPminus = -5. An entry of 0 leaves
        ' HPminus unset.
        If intValue <> 0 Then
            If intValue < 0 Then
                MyAdjustment.HPminus = intValue
            Else
                MyAdjustment.HPminus = -(intValue)
            End If
        End If

        strValue = txtApplyFatigue.Text
        intValue = CInt(strValue)

        If intValue <> 0 Then
            If intValue < 0 Then
                MyAdjustment.FPminus = intValue
            Else
                MyAdjustment.FPminus = -(intValue)
            End If
        End If

        strValue = txtRecoverHP.Text
        intValue = CInt(strValue)

        ' Recovery is stored as a positive size: 4 and -4 both give HPplus = 4. Unlike damage, 0
        ' still assigns HPplus = 0.
        If intValue > 0 Then
            MyAdjustment.HPplus = intValue
        Else
            MyAdjustment.HPplus = -(intValue)
        End If

        strValue = txtRecoverFP.Text
        intValue = CInt(strValue)

        ' Same rule as HP recovery: -3 or 3 gives FPplus = 3.
        If intValue > 0 Then
            MyAdjustment.FPplus = intValue
        Else
            MyAdjustment.FPplus = -(intValue)
        End If

        'Apply it to the character
        MyConsoleBlockData.ApplyAdjustment(MyAdjustment)

        ' The layout pass zeroes the boxes after the adjustment is sent; listeners are notified
        ' afterwards.
        AdjustLayout()

        RaiseEvent AdjustmentMade(Me)

    End Sub

    Private Function ValidAmount(ByVal sender As Object) As Boolean

        Dim objTextBox As TextBox

        Dim intValue As Integer = 0
        Dim strValue As String = ""
        Dim FieldName As String = ""

        ' FieldName serves as both the message text and the key in MyErrors, so each field owns at
        ' most one error entry. A sender name that matches no case leaves it empty.
        ValidAmount = True

        'Set the fieldname
        Select Case sender.name
            Case "txtApplyDamage"
                FieldName = "Apply damage: " & "Entered value was not a valid number."
            Case "txtApplyFatigue"
                FieldName = "Apply fatigue: " & "Entered value was not a valid number."
            Case "txtRecoverHP"
                FieldName = "Recover HP: " & "Entered value was not a valid number."
            Case "txtRecoverFP"
                FieldName = "Recover FP: " & "Entered value was not a valid number."
            Case Else
        End Select

        objTextBox = DirectCast(sender, TextBox)
        strValue = objTextBox.Text

        ' On failure the message is added once and RaiseError fires. On success the entry is
        ' removed and ClearError fires with the same text, so listeners can match the two events.
        If NotValidNumber(strValue) Then
            If Not MyErrors.Contains(FieldName) Then
                MyErrors.Add(FieldName, FieldName)
            End If
            RaiseEvent RaiseError(FieldName, sender)
            ValidAmount = False
        Else
            If MyErrors.Contains(FieldName) Then
                MyErrors.Remove(FieldName)
            End If
            RaiseEvent ClearError(FieldName)
        End If

        ' The button's state reflects errors across all four fields, not only the one just
        ' checked.
        If MyErrors.Count > 0 Then
            btnApply.Enabled = False
        Else
            btnApply.Enabled = True
        End If

    End Function

    Private Function NotValidNumber(ByVal NumberText As String) As Boolean
        Dim intNumber As Integer = 0
        ' IsNumeric accepts "2.5", but CInt rounds it to 2 while Val gives 2.5, so the mismatch
        ' marks it invalid. "7" passes. An overflowing value such as "3000000000" is caught and
        ' set to 0, which differs from Val, so it is invalid too.
        If IsNumeric(NumberText) Then
            Try
                intNumber = CInt(NumberText)
            Catch ex As Exception
                intNumber = 0
            End Try
            If intNumber = Val(NumberText) Then
                NotValidNumber = False
            Else
                NotValidNumber = True
            End If
        Else
            NotValidNumber = True
        End If
    End Function

    ''' <summary>
    ''' Re-runs the layout, which also resets the four entries to 0.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Same as UpdateYourDirtyItems: a full layout pass that zeroes the entries.
    ''' </summary>
    Public Sub Rebuild()
        AdjustLayout()
    End Sub

#End Region

End Class
