' Shows one character's attributes in a horizontal party console block, with text boxes that
' adjust current HP and FP. Assigning ConsoleBlockData takes the character and border colors from
' it, then calls AdjustLayout. AdjustLayout fills the labels from the character's traits and sizes
' the panel and the control, storing the result in DesiredSize. When an adjust box is validated,
' its text is checked, turned into a GMConsoleAdjustment and applied to the console data, then the
' block refreshes and raises AdjustmentMade. The Refreshing flag keeps that validation handler
' idle while AdjustLayout rewrites the boxes.
Imports System.Drawing.Drawing2D
Imports GCA5Engine
Imports System.Drawing

Public Class PartyConsoleAttributesBlockHorizontal
    Private MyChar As GCACharacter
    Private MyConsoleBlockData As GMConsoleContainer
    Private MyColorProfile As New BoxSettingsTraits
    ''' <summary>
    ''' True only while AdjustLayout runs, so its resetting of both adjust boxes to 0 can never be
    ''' applied as an adjustment.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Keyed by the message text, so each error message is held at most once; replaced whenever
    ''' ConsoleBlockData is assigned.
    ''' </summary>
    Private MyErrors As New Collection

    Public Event AdjustmentMade(ByVal sender As Object)

    Public Event RaiseError(ByVal ErrorMsg As String, ByVal sender As Object)
    Public Event ClearError(ByVal ErrorMsg As String)

    Private MyTitle As String = "Attributes"
    Public Property ConsoleBlockData() As GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GMConsoleContainer)
            ' Errors are cleared before the Nothing check, so assigning Nothing also clears them,
            ' while MyChar keeps its previous value.
            MyErrors = New Collection
            MyConsoleBlockData = value
            If MyConsoleBlockData Is Nothing Then Exit Property
            MyChar = MyConsoleBlockData.Character
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(1)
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

    Private MyBorderWidth As Integer = 3
    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            AdjustLayout()
        End Set
    End Property

    Private MyExtraBottomPadding As Integer = 0
    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
            AdjustLayout()
        End Set
    End Property

    Public Property ShadeAltLines As Boolean = True
    ''' <summary>
    ''' Recomputed on every AdjustLayout and then applied as the control's ClientSize.
    ''' </summary>
    Public Property DesiredSize() As New Size(0, 0)
#Region "events"
    Private Sub PartyConsoleAttributesBlockHorizontal_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub
    Private Sub PartyConsoleAttributesBlockHorizontal_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub
    Private Sub AdjustmentText_Validated(sender As Object, e As System.EventArgs) Handles txtAdjustHP.Validated, txtAdjustFP.Validated
        ' Mono validates every control when a form closes, also this block while it is hidden
        ' and has no console data.
        If Refreshing OrElse MyConsoleBlockData Is Nothing Then Exit Sub
        Dim tb As TextBox
        Dim total As Integer = 0
        Dim size As String = ""
        Dim adj As New GMConsoleAdjustment
        ' Invalid text stops here, after RaiseError has fired, and nothing is changed.
        If Not ValidAmount(sender) Then Exit Sub
        tb = CType(sender, TextBox)
        size = tb.Text
        ' CInt cannot fail here because NotValidNumber already rejected fractions and overflow.
        ' For example, "-3" in the HP box sets HPminus to -3 with the sign kept, and "5" in the FP
        ' box sets FPplus to 5.
        total = CInt(size)
        ' A zero entry, including the "0" that AdjustLayout writes, applies nothing.
        If total = 0 Then Exit Sub
        If total < 0 Then
            If tb.Name = "txtAdjustHP" Then
                adj.HPminus = total
            Else : adj.FPminus = total
            End If
        ElseIf total > 0 Then
            If tb.Name = "txtAdjustHP" Then
                adj.HPplus = total
            Else : adj.FPplus = total
            End If
        End If
        MyConsoleBlockData.ApplyAdjustment(adj)
        ' Reloads the current HP and FP into the labels and resets both boxes to 0.
        AdjustLayout()
        RaiseEvent AdjustmentMade(Me)
    End Sub
    Private Sub EnterTextBox(sender As Object, e As EventArgs) Handles txtAdjustFP.Enter, txtAdjustHP.Enter
        Dim tb As TextBox = CType(sender, TextBox)
        ' Selects the whole text on entry, so typing replaces the old amount.
        tb.SelectionStart = 0
        tb.SelectionLength = tb.Text.Length
    End Sub
    Private Sub LeaveTextBox(sender As Object, e As EventArgs) Handles txtAdjustFP.Leave, txtAdjustHP.Leave
        ' Late-bound assignment through Object; Nothing resets BackColor to Color.Empty, which
        ' makes the box take its parent's color again.
        sender.backcolor = Nothing
    End Sub
#End Region
#Region "layout"
    Private Sub AdjustLayout()
        Refreshing = True
        pnlSurface.Padding = New Padding(MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)
        If MyColorProfile IsNot Nothing Then pnlSurface.BackColor = MyColorProfile.BorderColor
        ' With no character, only the padding, border color and sizing are updated, and the labels
        ' keep their previous text.
        If MyChar IsNot Nothing Then
            Dim t As GCATrait
            Dim charname As String = "Unappealing"
            Dim i As Integer
            Dim reaction As String
            ' A trait counts only when its bonuslist tag is not empty; otherwise its part reads
            ' +0. Unappealing comes first and Appealing second, so Unappealing at -2 with no
            ' Appealing gives "-2/+0".
            t = MyChar.ItemByNameAndExt(charname, 1, 0)
            reaction = ""
            If t IsNot Nothing AndAlso t.TagItem("bonuslist") <> "" Then
                i = CInt(t.TagItem("syslevels"))
                If i >= 0 Then
                    reaction = reaction & "+" & CStr(i)
                Else
                    reaction = reaction & CStr(i)
                End If
            Else
                reaction = reaction & "+0"
            End If

            charname = "Appealing"
            t = MyChar.ItemByNameAndExt(charname, 1, 0)
            If t IsNot Nothing AndAlso t.TagItem("bonuslist") <> "" Then
                i = CInt(t.TagItem("syslevels"))
                If i >= 0 Then
                    reaction = reaction & "/+" & CStr(i)
                Else
                    reaction = reaction & "/" & CStr(i)
                End If
            Else
                reaction = reaction & "/+0"
            End If
            lblReaction.Text = reaction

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

            ' The label shows the maximum from the trait score, then the current value from the
            ' console data, for example "12 / 9". With no console data the current value equals
            ' the maximum.
            Dim s As String = GetStatValue("Hit Points")
            Dim Cur As Integer
            If MyConsoleBlockData Is Nothing Then
                Cur = CInt(s)
            Else
                Cur = MyConsoleBlockData.CurrentHP
            End If
            lblHP.Text = s & " / " & Cur.ToString

            s = GetStatValue("Fatigue Points")
            If MyConsoleBlockData Is Nothing Then
                Cur = CInt(s)
            Else
                Cur = MyConsoleBlockData.CurrentFP
            End If
            lblFP.Text = s & " / " & Cur.ToString

            txtAdjustHP.Text = CStr(0)
            txtAdjustFP.Text = CStr(0)
        End If

        Dim total As Integer = 0
        ' The content width is measured to txtAdjustFP's right edge and the height to its bottom
        ' edge, each plus the margins.
        total = ((txtAdjustFP.Right + txtAdjustFP.Margin.Right) + pnlContent.Margin.Right)
        Dim ReportSize As New Size(total, (txtAdjustFP.Bottom + pnlContent.Margin.Bottom))

        total = total + pnlSurface.Padding.Horizontal
        ' The panel's client area is sized first. The control's size then uses the panel's
        ' resulting outer height plus MyExtraBottomPadding. For example, content 200 wide with a
        ' border of 3 gives a total width of 206.
        DesiredSize = New Size(total, ReportSize.Height + pnlContent.Top + pnlSurface.Padding.Vertical)
        pnlSurface.ClientSize = DesiredSize
        DesiredSize = New Size(total, pnlSurface.Size.Height + MyExtraBottomPadding)

        Me.ClientSize = DesiredSize
        Refreshing = False
    End Sub
    ''' <summary>
    ''' Returns "%error" when the character has no trait of that name.
    ''' </summary>
    Private Function GetStatValue(ByVal StatName As String) As String
        Dim t As GCATrait = MyChar.ItemByNameAndExt(StatName, 1, 0)
        If t Is Nothing Then Return "%error"
        Return t.Score.ToString
    End Function
#End Region
#Region "validation"
    Private Function ValidAmount(ByVal sender As Object) As Boolean
        Dim tb As TextBox
        Dim name As String = ""
        Dim size As String = ""
        Dim total As Integer = 0
        Dim Ok As Boolean = True
        ' Late-bound Name lookup; each box has its own message, so clearing one box's error leaves
        ' the other's in place.
        Select Case sender.name
            Case "txtAdjustHP"
                name = "HP: Entered value was not a valid number."
            Case "txtAdjustFP"
                name = "FP: Entered value was not a valid number."
        End Select
        tb = CType(sender, TextBox)
        size = tb.Text
        If NotValidNumber(size) Then
            If Not (MyErrors.Contains(name)) Then MyErrors.Add(name, name)
            RaiseEvent RaiseError(name, sender)
            Ok = False
        Else
            If MyErrors.Contains(name) Then MyErrors.Remove(name)
            RaiseEvent ClearError(name)
        End If
        Return Ok
    End Function
    ''' <summary>
    ''' Catches non-numeric, fractional and overflowing text. "1.5" gives 2 from CInt but 1.5 from
    ''' Val, so it is rejected. Overflow makes the catch set i to 0, which then differs from Val, so
    ''' that text is rejected too. "3" passes because 3 equals 3.
    ''' </summary>
    Private Function NotValidNumber(ByVal NumberText As String) As Boolean
        'returns TRUE if IT DIDN'T WORK
        If IsNumeric(NumberText) Then
            Dim i As Integer
            Try
                i = CInt(NumberText)
            Catch ex As Exception
                i = 0
            End Try

            'need to make sure that's not like 1.2 years or something.
            If i = Val(NumberText) Then Return False
        End If

        Return True
    End Function
#End Region
#Region "API"
    ''' <summary>
    ''' Both public entry points only rerun AdjustLayout, which reads the current character and
    ''' console data again.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub
    Public Sub Rebuild()
        AdjustLayout()
    End Sub
#End Region


End Class
