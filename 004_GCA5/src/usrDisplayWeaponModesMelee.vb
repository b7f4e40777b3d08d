' A user control that lists an item's melee damage modes, one line control per mode, and writes
' edits from those lines back into the item. Setting EditItem, AllowSetDamageBasedOn or the font,
' or calling Rebuild, runs AdjustLayout. AdjustLayout discards the previous lines, colours the
' header labels and stacks a new line under the header for each mode tagged "charreach". When a
' line reports a change, LineValuesChanged stores that line's "damagebasedon" value on the item
' and raises ValuesChanged.
Imports GCA5Engine

Public Class usrDisplayWeaponModesMelee
    Private pItem As New GCATrait
    ''' <summary>
    ''' Holds the line controls made by the latest layout pass, in display order, and is replaced
    ''' with a new collection at the start of each pass.
    ''' </summary>
    Private pLines As New Collection
    ''' <summary>
    ''' The width of the shaded header band drawn by the Paint handler; it is worked out in
    ''' AdjustLayout.
    ''' </summary>
    Private RightEdge As Integer = 0
    Private pAllowSetDamageBasedOn

    Public Event ValuesChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Setting this rebuilds the lines at once, so each line's damage-based-on field appears or
    ''' hides straight away.
    ''' </summary>
    Public Property AllowSetDamageBasedOn As Boolean
        Get
            AllowSetDamageBasedOn = pAllowSetDamageBasedOn
        End Get
        Set(ByVal value As Boolean)
            pAllowSetDamageBasedOn = value
            AdjustLayout()
        End Set
    End Property
    ''' <summary>
    ''' Assigning an item rebuilds the display; Nothing leaves the control with no mode lines.
    ''' </summary>
    Public Property EditItem As GCATrait
        Get
            EditItem = pItem
        End Get
        Set(ByVal value As GCATrait)
            pItem = value
            AdjustLayout()
        End Set
    End Property

#Region "Font and Color Properties"
    ''' <summary>
    ''' These colours are read only inside AdjustLayout, so a change shows only after the next
    ''' rebuild, for example through Rebuild.
    ''' </summary>
    Public Property BackgroundColor As Color = Color.White
    Public Property TitleShadeColor As Color = Color.Black
    Public Property TitleTextColor As Color = Color.White
    Public Property SubheadShadeColor As Color = Color.Gray
    Public Property SubheadTextColor As Color = Color.White
    Public Property ModeBackgroundColor As Color = Color.White
    Public Property ModeBorderColor As Color = Color.White
    Public Property ModeShadeColor As Color = Color.White
    Public Property ModeTextColor As Color = Color.Black
    Public Property ModeBorderColorAlt As Color = SystemColors.ControlLight
    Public Property ModeShadeColorAlt As Color = SystemColors.ControlLight
    Public Property ModeTextColorAlt As Color = Color.Black
    Public Property ShowBreak As Boolean = False
#End Region

    Private Sub usrDisplayWeaponModesRanged_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub
    ''' <summary>
    ''' The tag is stored under the line's ModeNumber before the event is raised, so handlers of
    ''' ValuesChanged already read the new value from the item.
    ''' </summary>
    Private Sub LineValuesChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender Is Nothing Then Exit Sub
        Dim ctl As usrWeaponModeLineMelee = CType(sender, usrWeaponModeLineMelee)
        pItem.DamageModeTagItemSet(ctl.ModeNumber, "damagebasedon", ctl.DamageBasedOn)
        RaiseEvent ValuesChanged(Me, New EventArgs)
    End Sub
    Private Sub AdjustLayout()
        Dim alt As Boolean = False
        Dim tagcount As Integer
        Dim ctl As Control, tagindex As Integer, top As Integer
        Dim newLine As usrWeaponModeLineMelee
        ' The loop counts down because RemoveAt shifts every later index; counting up would skip
        ' the control that follows each removed one.
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            ctl = Me.Controls(i)
            If TypeOf ctl Is usrWeaponModeLineMelee Then
                Me.Controls.RemoveAt(i)
                ' usrWeaponLine is the same type, so it is taken out of Controls too, but it is
                ' neither unhooked nor disposed.
                If ctl IsNot usrWeaponLine Then
                    RemoveHandler CType(ctl, usrWeaponModeLineMelee).ValuesChanged, AddressOf LineValuesChanged
                    ctl.Dispose()
                End If
            End If
        Next
        pLines = New Collection
        If pItem Is Nothing Then Exit Sub
        usrWeaponLine.Visible = False
        lblTitle.BackColor = TitleShadeColor : lblTitle.ForeColor = TitleTextColor
        Me.BackColor = BackgroundColor
        lblMode.BackColor = SubheadShadeColor : lblMode.ForeColor = SubheadTextColor
        lblBreak.BackColor = SubheadShadeColor : lblBreak.ForeColor = SubheadTextColor
        lblDamage.BackColor = SubheadShadeColor : lblDamage.ForeColor = SubheadTextColor
        lblLevel.BackColor = SubheadShadeColor : lblLevel.ForeColor = SubheadTextColor
        lblNotes.BackColor = SubheadShadeColor : lblNotes.ForeColor = SubheadTextColor
        lblST.BackColor = SubheadShadeColor : lblST.ForeColor = SubheadTextColor
        lblReach.BackColor = SubheadShadeColor : lblReach.ForeColor = SubheadTextColor
        lblNotes.Visible = False
        ' The band reaches past the ST label, or past the Break label when ShowBreak is set.
        RightEdge = lblST.Right + lblST.Margin.Right + Me.Margin.Right
        If ShowBreak Then
            lblBreak.Visible = True
            RightEdge = lblBreak.Right + lblBreak.Margin.Right + Me.Margin.Right
        Else
            lblBreak.Visible = False
        End If
        With pItem
        top = lblMode.Bottom + lblMode.Margin.Bottom
            tagcount = .DamageModeTagItemCount("charreach")
            ' An item with no "charreach" modes gets the coloured header but no lines.
            If tagcount = 0 Then Exit Sub
            tagindex = .DamageModeTagItemAt("charreach", 0)
            ' The body runs once for the first index found. Each later lookup starts one past the
            ' current mode, and the loop ends when the lookup returns zero or less.
            Do
                newLine = New usrWeaponModeLineMelee
                With newLine
                    .ShowBreak = ShowBreak
                    .ModeNumber = tagindex
                    .Mode = pItem.Modes.Mode(tagindex)
                    If alt Then
                        .BorderColor = ModeBorderColorAlt
                        .ShadeColor = ModeShadeColorAlt
                        .TextColor = ModeTextColorAlt
                        .BackgroundColor = ModeBackgroundColor

                    Else
                        .BorderColor = ModeBorderColor
                        .ShadeColor = ModeShadeColor
                        .TextColor = ModeTextColor
                        .BackgroundColor = ModeBackgroundColor
                    End If
                    If pAllowSetDamageBasedOn Then
                        .ShowDamageBasedOn = True
                        .DamageBasedOn = pItem.DamageModeTagItem(tagindex, "damagebasedon")
                    Else
                        .ShowDamageBasedOn = False
                    End If
                    Me.Controls.Add(newLine)
                    pLines.Add(newLine)
                    AddHandler .ValuesChanged, AddressOf LineValuesChanged
                    .Top = top
                    alt = Not alt
                    .Visible = True
                    .Show()
                    top += .Height
                End With
                tagindex = .DamageModeTagItemAt("charreach", tagindex + 1)
            Loop Until tagindex <= 0
        End With

    End Sub
    Public Sub Rebuild()
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Fills a band in SubheadShadeColor from the top padding down to 5 pixels below lblMode,
    ''' RightEdge wide, behind the subhead labels.
    ''' </summary>
    Private Sub usrDisplayWeaponModesMelee_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim top As Integer = 0
        top = Me.Padding.Top
        Dim r As New PointF(0, top)
        Dim s As New SizeF(RightEdge, lblMode.Bottom + 5)
        Dim bbrush As Brush = New SolidBrush(SubheadShadeColor)
        Dim Pen As Pen = New Pen(SubheadShadeColor, 1)
        e.Graphics.FillRectangle(bbrush, New RectangleF(r, s))
        bbrush.Dispose()
        Pen.Dispose()
    End Sub
End Class
