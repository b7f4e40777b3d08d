''' <summary>
''' A user control that lists a trait's ranged attack modes, one row control per mode, under a fixed
''' band of column headers. Setting EditItem or AllowSetDamageBasedOn, changing the font, or calling
''' Rebuild runs AdjustLayout, which throws away the old rows and builds new ones from the modes
''' tagged "charrangemax". When a row reports an edit, LineValuesChanged writes its "damagebasedon"
''' value back to the trait and raises ValuesChanged. AdjustLayout also sets RightEdge, which Paint
''' uses to size the header band.
''' </summary>
Public Class usrDisplayWeaponModesRanged
    Public Event ValuesChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Starts as Nothing, which converts to False when the property getter returns it as Boolean,
    ''' so rows have no damage-based-on editor until the property is set.
    ''' </summary>
    Private pAllowSetDamageBasedOn As Object

    Private pItem As GCA5Engine.GCATrait

    ''' <summary>
    ''' Holds the row controls in build order; AdjustLayout replaces it with a new collection on
    ''' every pass.
    ''' </summary>
    Private pLines As Collection

    Public Property AllowSetDamageBasedOn() As Boolean
        Get
            Return pAllowSetDamageBasedOn
        End Get
        Set(ByVal value As Boolean)
            ' Setting this rebuilds the rows, so they gain or lose the damage-based-on editor.
            pAllowSetDamageBasedOn = value
            AdjustLayout()
        End Set
    End Property

    Public Property EditItem() As GCA5Engine.GCATrait
        Get
            Return pItem
        End Get
        Set(ByVal value As GCA5Engine.GCATrait)
            pItem = value
            AdjustLayout()
        End Set
    End Property

    Private Sub usrDisplayWeaponModesRanged_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Uses the sending row's ModeNumber to pick which damage mode of pItem receives the row's
    ''' DamageBasedOn value.
    ''' </summary>
    Private Sub LineValuesChanged(ByVal sender As Object, ByVal e As EventArgs)
        If (sender Is Nothing) Then Return
        Dim s As usrWeaponModeLineRanged = sender

        pItem.DamageModeTagItemSet(s.ModeNumber, "damagebasedon", s.DamageBasedOn)
        RaiseEvent ValuesChanged(Me, New EventArgs)
    End Sub

    Private Sub AdjustLayout()
        Dim f As Boolean = False
        Dim c As Control
        Dim m As Integer
        Dim nMode As Integer
        Dim nTop As Integer
        ' Walks backwards because RemoveAt shifts later controls down; walking forwards would skip
        ' the control that follows each removed one.
        For m = Me.Controls.Count - 1 To 0 Step -1
            c = Me.Controls(m)
            If TypeOf (c) Is usrWeaponModeLineRanged Then
                Me.Controls.RemoveAt(m)
                RemoveHandler DirectCast(c, usrWeaponModeLineRanged).ValuesChanged, AddressOf LineValuesChanged
                ' The designer's usrWeaponLine is taken out of Controls but kept alive; every
                ' other row is disposed.
                If c IsNot usrWeaponLine Then c.Dispose()
            End If
        Next
        ' pLines is reset before the Nothing check, so clearing EditItem leaves the control with
        ' no rows.
        pLines = New Collection
        If (pItem Is Nothing) Then Return

        usrWeaponLine.Visible = False ' make it invisible when we redraw, or nothing will be displayed!

        lblTitle.BackColor = TitleShadeColor
        lblTitle.ForeColor = TitleTextColor
        Me.BackColor = BackgroundColor

        lblMode.BackColor = SubheadShadeColor
        lblMode.ForeColor = SubheadTextColor
        lblAcc.BackColor = SubheadShadeColor
        lblAcc.ForeColor = SubheadTextColor
        lblBulk.BackColor = SubheadShadeColor
        lblBulk.ForeColor = SubheadTextColor
        lblDamage.BackColor = SubheadShadeColor
        lblDamage.ForeColor = SubheadTextColor
        lblLC.BackColor = SubheadShadeColor
        lblLC.ForeColor = SubheadTextColor
        lblLevel.BackColor = SubheadShadeColor
        lblLevel.ForeColor = SubheadTextColor
        lblMalf.BackColor = SubheadShadeColor
        lblMalf.ForeColor = SubheadTextColor
        lblNotes.BackColor = SubheadShadeColor
        lblNotes.ForeColor = SubheadTextColor
        lblRange.BackColor = SubheadShadeColor
        lblRange.ForeColor = SubheadTextColor
        lblRcl.BackColor = SubheadShadeColor
        lblRcl.ForeColor = SubheadTextColor
        lblRoF.BackColor = SubheadShadeColor
        lblRoF.ForeColor = SubheadTextColor
        lblShots.BackColor = SubheadShadeColor
        lblShots.ForeColor = SubheadTextColor
        lblST.BackColor = SubheadShadeColor
        lblST.ForeColor = SubheadTextColor

        lblNotes.Visible = False ' cannot be shown in this display
        ' The header band ends after the Rcl column by default. It widens to the LC or Malf column
        ' when those are shown. Without LC, Malf moves into the LC slot.
        RightEdge = lblRcl.Right + lblRcl.Margin.Right + Me.Margin.Right
        If (ShowLC) Then
            lblLC.Visible = True
            RightEdge = lblLC.Right + lblLC.Margin.Right + Me.Margin.Right
            lblMalf.Left = lblLC.Right + lblLC.Margin.Right + lblMalf.Margin.Left
        Else
            lblLC.Visible = False
            lblMalf.Left = lblLC.Left
        End If
        If (ShowMalf) Then
            lblMalf.Visible = True
            RightEdge = lblMalf.Right + lblMalf.Margin.Right + Me.Margin.Right
        Else
            lblMalf.Visible = False
        End If

        ' now come the trait-specific modes
        With pItem
            ' The first row sits just below the column headers; each row then moves nTop down by
            ' its own height.
            nTop = lblMode.Bottom + lblMode.Margin.Bottom
            Dim m1 As Integer
            ' With no modes tagged "charrangemax" no rows are built and the template line stays
            ' hidden.
            m1 = .DamageModeTagItemCount("charrangemax")
            If (m1 = 0) Then
                usrWeaponLine.Visible = False
                Return
            Else
                ' Each lookup starts searching at the mode after the one just built, and a result
                ' of 0 or less ends the loop. If the lookups return 1, then 3, then 0, rows are
                ' built for modes 1 and 3.
                nMode = .DamageModeTagItemAt("charrangemax", 0)
                Do
                    Dim u As usrWeaponModeLineRanged = New usrWeaponModeLineRanged
                    u.ShowMalf = ShowMalf
                    u.ShowLC = ShowLC

                    u.ModeNumber = nMode
                    u.Mode = pItem.Modes.Mode(nMode)
                    ' f alternates, so the first row uses the normal mode colors, the second uses
                    ' the Alt colors, and so on.
                    If (f = True) Then
                        u.BorderColor = ModeBorderColorAlt
                        u.ShadeColor = ModeShadeColorAlt
                        u.TextColor = ModeTextColorAlt
                        u.BackgroundColor = ModeBackgroundColor
                    Else
                        u.BorderColor = ModeBorderColor
                        u.ShadeColor = ModeShadeColor
                        u.TextColor = ModeTextColor
                        u.BackgroundColor = ModeBackgroundColor
                    End If
                    ' DamageBasedOn is read from the trait only when editing is allowed; otherwise
                    ' the row's editor is hidden and left unset.
                    If (pAllowSetDamageBasedOn) Then
                        u.ShowDamageBasedOn = True
                        u.DamageBasedOn = .DamageModeTagItem(nMode, "damagebasedon")
                    Else
                        u.ShowDamageBasedOn = False
                    End If
                    Me.Controls.Add(u)
                    pLines.Add(u)
                    ' This handler is removed again in the teardown loop at the start of the next
                    ' AdjustLayout, so rebuilds do not stack handlers.
                    AddHandler u.ValuesChanged, AddressOf LineValuesChanged
                    u.Top = nTop
                    f = Not f
                    u.Visible = True
                    u.Show()
                    nTop = nTop + u.Height
                    nMode = .DamageModeTagItemAt("charrangemax", nMode + 1)
                Loop Until (nMode <= 0)
            End If
        End With
    End Sub

    Public Sub Rebuild()
        AdjustLayout()
    End Sub

    Private RightEdge As Integer = 0

    ''' <summary>
    ''' Fills the header band from Padding.Top, RightEdge wide and lblMode.Bottom tall, in the
    ''' subhead shade so gaps between the header labels match them.
    ''' </summary>
    Private Sub usrDisplayWeaponModesRanged_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim n As Integer = 0
        With e.Graphics
            n = Me.Padding.Top
            Dim pt As New Point(0, n)
            Dim sz As New SizeF(RightEdge, Me.lblMode.Bottom)
            Dim fb As Brush = New SolidBrush(SubheadShadeColor)
            Dim fp As Pen = New Pen(SubheadShadeColor, 1)
            .FillRectangle(fb, New RectangleF(pt, sz))
            fb.Dispose()
            fp.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' These colors and flags are read only inside AdjustLayout, so changing them takes effect at
    ''' the next rebuild.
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
    ''' <summary>
    ''' Copied into each row and used to place the Malf and LC headers, so rows and headers stay
    ''' aligned only when both change together through a rebuild.
    ''' </summary>
    Public Property ShowMalf As Boolean = False
    Public Property ShowLC As Boolean = False
End Class
