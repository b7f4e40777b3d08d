' A user control that shows a character's attributes, its reaction modifiers and its HP/FP inside
' a bordered, colored panel, and takes typed HP or FP adjustments. Assigning ConsoleBlockData
' caches the character and a color profile, then AdjustLayout fills the labels and works out the
' control's size. Title, BorderWidth, ExtraBottomSpacing, font changes and the two public refresh
' methods all rerun AdjustLayout. A validated adjustment box is checked by ValidAmount, turned
' into a plus or minus HP/FP adjustment, and applied to the container. The display is then rebuilt
' before AdjustmentMade is raised.
Option Explicit On


Public Class PartyConsoleAttributesBlock2Col

    ''' <summary>
    ''' True only while AdjustLayout runs, so the validation handler ignores anything that happens
    ''' while the boxes are being rewritten.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Messages for adjustment boxes that currently hold bad input, keyed by the message text so
    ''' each appears at most once; reset whenever new console data is assigned.
    ''' </summary>
    Private MyErrors As New Collection
    Private MyChar As GCA5Engine.GCACharacter

#Region " Event to Respond To "
    ''' <summary>
    ''' Raised after an HP/FP adjustment has been applied and the display rebuilt; RaiseError and
    ''' ClearError carry the per-box messages built in ValidAmount.
    ''' </summary>
    Public Event AdjustmentMade(ByVal sender As Object)
    Public Event RaiseError(ByVal ErrorMsg As String, ByVal sender As Object)
    Public Event ClearError(ByVal ErrorMsg As String)

#End Region

#Region " ConsoleBlock Controls "

    Private MyConsoleBlockData As GCA5Engine.GMConsoleContainer
    Private MyColorProfile As New GCA5Engine.BoxSettingsTraits

    Public Property ConsoleBlockData() As GCA5Engine.GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GCA5Engine.GMConsoleContainer)
            MyErrors = New Collection
            MyConsoleBlockData = value

            'if no char is loaded then
            If MyConsoleBlockData Is Nothing Then
                ' Returns without calling AdjustLayout, so the labels keep whatever they last
                ' showed until another layout is triggered.
                MyChar = Nothing
                Return
            End If

            'stash a copy of the char
            MyChar = MyConsoleBlockData.Character

            'set the color scheme
            MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.CharacterTraitColors(1)

            AdjustLayout()

        End Set
    End Property

    Dim MyTitle As String = "Attributes"
    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property

    Dim _ShadeAltLines As Boolean = True
    Public Property ShadeAltLines() As Boolean
        Get
            Return _ShadeAltLines
        End Get
        Set(ByVal value As Boolean)
            _ShadeAltLines = value
        End Set
    End Property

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

    ''' <summary>
    ''' Reused by AdjustLayout as a working value: first the content size, then the surface panel
    ''' size, and finally the control's own client size.
    ''' </summary>
    Public Property DesiredSize() As New Size(0, 0)


#End Region

    Private Sub PartyConsoleAttributesBlock2Col_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        AdjustLayout()
    End Sub

    Private Sub AdjustmentText_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdjustFP.Validated, txtAdjustHP.Validated

        If Refreshing Then Return
        If MyConsoleBlockData Is Nothing Then Return

        Dim MyAdjust As Integer = 0
        Dim MySource As TextBox
        Dim MyText As String = ""
        Dim Adj As New GCA5Engine.GMConsoleAdjustment

        'if the input text is bad then leave
        If Not ValidAmount(sender) Then Return

        MySource = CType(sender, TextBox)
        MyText = MySource.Text
        ' Only reached after ValidAmount accepted the text, so it converts to a whole number.
        MyAdjust = CType(MyText, Integer)

        'alter only on a non-zero amount
        If MyAdjust = 0 Then Return

        'set either a HP or a FP adjustment
        If MyAdjust < 0 Then
            ' The HP field is set only for the box named txtAdjustHP; any other sender counts as
            ' FP. Negative amounts go into the minus fields still negative, e.g. -3 sets HPminus
            ' to -3.
            If MySource.Name = "txtAdjustHP" Then
                Adj.HPminus = MyAdjust
            Else
                Adj.FPminus = MyAdjust
            End If
        ElseIf MyAdjust > 0 Then
            If MySource.Name = "txtAdjustHP" Then
                Adj.HPplus = MyAdjust
            Else
                Adj.FPplus = MyAdjust
            End If
        End If

        'submit the adjustment
        MyConsoleBlockData.ApplyAdjustment(Adj)

        ' The rebuild shows the new current values and puts both boxes back to 0.
        AdjustLayout()

        RaiseEvent AdjustmentMade(Me)
    End Sub

    ''' <summary>
    ''' Selects the whole entry so that typing replaces the previous amount.
    ''' </summary>
    Private Sub EnterTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdjustFP.Enter, txtAdjustHP.Enter
        Dim xControl As TextBox

        xControl = CType(sender, TextBox)
        xControl.SelectionStart = 0
        xControl.SelectionLength = xControl.Text.Length
    End Sub

    Private Sub LeaveTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdjustFP.Leave, txtAdjustHP.Leave
        sender.backcolor = Nothing
    End Sub

    ''' <summary>
    ''' Applies border padding, colors and title, fills the labels when a character is loaded, then
    ''' sizes the surface panel and the control around the content.
    ''' </summary>
    Private Sub AdjustLayout()
        Refreshing = True

        pnlSurface.Padding = New Padding(BorderWidth, BorderWidth, BorderWidth, BorderWidth)

        'set the color scheme if we have color schemes
        If MyColorProfile IsNot Nothing Then
            lblHeader.BackColor = MyColorProfile.TitleBackColor
            lblHeader.ForeColor = MyColorProfile.TitleForeColor

            pnlSurface.BackColor = MyColorProfile.BorderColor
        End If

        'title is on the header label
        lblHeader.Text = MyTitle

        'are we loading a char or doing a blank?
        If MyChar IsNot Nothing Then
            'loading a char
            Dim ThisTrait As GCA5Engine.GCATrait
            Dim ThisTraitName As String
            Dim ThisNumber As Integer
            Dim ThisText As String

            ' Reaction text reads "Unappealing/Appealing". A trait counts only if its bonuslist
            ' tag is not empty, and its syslevels value is shown signed, e.g. syslevels 2 and -1
            ' give "+2/-1"; an absent trait gives "+0".
            ThisTraitName = "Unappealing"
            ThisTrait = MyChar.ItemByNameAndExt(ThisTraitName, 1, 0)
            ThisText = ""
            If ThisTrait IsNot Nothing AndAlso ThisTrait.TagItem("bonuslist") <> "" Then
                ThisNumber = CInt(ThisTrait.TagItem("syslevels"))
                If ThisNumber >= 0 Then
                    ThisText = ThisText & "+" & ThisNumber
                Else
                    ThisText = ThisText & ThisNumber
                End If
            Else
                ThisText = ThisText & "+0"
            End If

            ThisTraitName = "Appealing"
            ThisTrait = MyChar.ItemByNameAndExt(ThisTraitName, 1, 0)
            If ThisTrait IsNot Nothing AndAlso ThisTrait.TagItem("bonuslist") <> "" Then
                ThisNumber = CInt(ThisTrait.TagItem("syslevels"))
                If ThisNumber >= 0 Then
                    ThisText = ThisText & "/" & "+" & ThisNumber
                Else
                    ThisText = ThisText & "/" & ThisNumber
                End If
            Else
                ThisText = ThisText & "/+0"
            End If

            lblReaction.Text = ThisText

            ' GetStatValue gives the trait's score, or "%error" when the character has no such
            ' trait.
            lblST.Text = GetStatValue("ST")
            lblDX.Text = GetStatValue("DX")
            lblIQ.Text = GetStatValue("IQ")
            lblHT.Text = GetStatValue("HT")
            lblWill.Text = GetStatValue("Will")
            lblPer.Text = GetStatValue("Perception")

            lblSpeed.Text = GetStatValue("Basic Speed")
            lblMove.Text = GetStatValue("Basic Move")
            lblDodge.Text = GetStatValue("Dodge")
            lblDR.Text = GetStatValue("DR")

            ThisText = GetStatValue("Hit Points")
            ' The label reads maximum then current, e.g. "12 / 9". The current value comes from
            ' the console data when present, otherwise the maximum is repeated.
            If MyConsoleBlockData Is Nothing Then
                ThisNumber = CInt(ThisText)
            Else
                ThisNumber = MyConsoleBlockData.CurrentHP
            End If
            lblHP.Text = ThisText & " / " & ThisNumber.ToString

            ThisText = GetStatValue("Fatigue Points")
            If MyConsoleBlockData Is Nothing Then
                ThisNumber = CInt(ThisText)
            Else
                ThisNumber = MyConsoleBlockData.CurrentFP
            End If
            lblFP.Text = ThisText & " / " & ThisNumber.ToString

            'reset the deltas
            txtAdjustHP.Text = 0
            txtAdjustFP.Text = 0

        End If

        ' Content width runs to the right edge of the FP box plus its and the content panel's
        ' right margins; content height runs to the bottom of the Perception label.
        Dim AdjustmentsHTRight As Integer = 0
        AdjustmentsHTRight = txtAdjustFP.Right + txtAdjustFP.Margin.Right + pnlContent.Margin.Right

        DesiredSize = New Size(AdjustmentsHTRight, lblPer.Bottom + pnlContent.Margin.Bottom)

        'adjust the surface panel then the whole thing
        AdjustmentsHTRight += pnlSurface.Padding.Horizontal
        ' Adds padding and the content panel's offset. For example, content of 200×150,
        ' pnlContent.Top of 20 and BorderWidth 3 give a surface of 206×176.
        Me.DesiredSize = New Size(AdjustmentsHTRight, DesiredSize.Height + pnlContent.Top + pnlSurface.Padding.Vertical)

        pnlSurface.ClientSize = DesiredSize
        ' The control is as tall as the surface panel plus ExtraBottomSpacing, e.g. 176 + 1 = 177
        ' in the example above.
        Me.DesiredSize = New Size(AdjustmentsHTRight, pnlSurface.Size.Height + MyExtraBottomPadding)

        Me.ClientSize = DesiredSize
        Refreshing = False

    End Sub

    ''' <summary>
    ''' Relies on MyChar being set; it is called only from the loaded-character branch of
    ''' AdjustLayout.
    ''' </summary>
    Private Function GetStatValue(ByVal StatName As String) As String
        Dim ThisTrait As GCA5Engine.GCATrait

        ThisTrait = MyChar.ItemByNameAndExt(StatName, 1, 0)

        If ThisTrait Is Nothing Then Return ("%error")
        Return (ThisTrait.Score.ToString)
    End Function

    ''' <summary>
    ''' Checks one adjustment box, records or clears its message in MyErrors, and raises RaiseError
    ''' or ClearError so the owner can show the state; returns False on bad input.
    ''' </summary>
    Private Function ValidAmount(ByVal sender As Object) As Boolean

        Dim MySource As TextBox
        Dim MyAmount As Integer = 0
        Dim MyString As String = ""
        Dim MyErrorMsg As String = ""
        Dim MyReturn As Boolean = True

        'bin errors from this control
        Select Case sender.name
            Case "txtAdjustHP"
                MyErrorMsg = "HP: Entered value was not a valid number."
            Case "txtAdjustFP"
                MyErrorMsg = "FP: Entered value was not a valid number."

        End Select

        'set my error done for this adjustment process
        MySource = CType(sender, TextBox)
        MyString = MySource.Text

        If NotValidNumber(MyString) Then
            'hurl an event and make a note of it locally
            If Not MyErrors.Contains(MyErrorMsg) Then MyErrors.Add(MyErrorMsg, MyErrorMsg)

            RaiseEvent RaiseError(MyErrorMsg, sender)

            MyReturn = False

        Else
            'hurl a clean bill of health message
            If MyErrors.Contains(MyErrorMsg) Then MyErrors.Remove(MyErrorMsg)

            RaiseEvent ClearError(MyErrorMsg)
        End If

        Return MyReturn
    End Function

    ''' <summary>
    ''' Accepts text only if it is numeric and CInt equals Val. "12" passes. "3.5" fails because
    ''' CInt rounds it to 4. "abc" fails the numeric test. An overflowing value makes CInt throw,
    ''' leaving 0, which differs from Val, so it also fails.
    ''' </summary>
    Private Function NotValidNumber(ByVal NumberText As String) As Boolean
        Dim MyTestInt As Integer

        If IsNumeric(NumberText) Then
            Try
                MyTestInt = CInt(NumberText)
            Catch ex As Exception
                MyTestInt = 0
            End Try
            If MyTestInt = Val(NumberText) Then Return False

        End If

        Return True
    End Function


    ''' <summary>
    ''' Both public refresh entry points simply rebuild the display from the current character and
    ''' console data.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub

    Public Sub Rebuild()
        AdjustLayout()
    End Sub

End Class
