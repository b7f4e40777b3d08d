' Wraps one inner movement box in a padded panel so the panel's padding shows as an even border,
' and sizes this control to fit that box. Character and Title pass straight through to the inner
' box. Any size or font change, on this control or on the inner box, runs AdjustLayout again. The
' inner box's LoadoutChanged is passed on to listeners of this block.
Option Strict On
Option Explicit On
Option Infer Off

Public Class PartyConsoleMovementBlock

#Region "Control Definition"
    ''' <summary>
    ''' Raised with this block as the sender, not the inner box, so listeners can tell which block
    ''' changed.
    ''' </summary>
    Public Event LoadoutChanged(ByVal sender As Object)

    Public Property Character() As GCA5Engine.GCACharacter
        Get
            Return boxMove.Character
        End Get
        Set(ByVal value As GCA5Engine.GCACharacter)
            boxMove.Character = value
            ' A new character can change the inner box's height, so the panel and this control are
            ' resized right away.
            AdjustLayout()
        End Set
    End Property

    Public Property Title() As String
        Get
            Return boxMove.Title
        End Get
        Set(ByVal value As String)
            boxMove.Title = value
            AdjustLayout()
        End Set
    End Property

    Public Property ShadeAltLines As Boolean = True

    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            ' Stored only; the new width takes effect the next time AdjustLayout runs, such as on
            ' Rebuild or a resize.
            MyBorderWidth = value
        End Set
    End Property

    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed by every AdjustLayout call; the 300 x 100 value only holds until the first
    ''' layout.
    ''' </summary>
    Public Property DesiredSize As New Size(300, 100)

    Private Sub PartyConsoleProtectionBlock_SizeChanged(sender As Object, e As System.EventArgs) Handles MyBase.SizeChanged
        AdjustLayout()
    End Sub

    Private Sub PartyConsoleProtectionBlock_FontChanged(sender As Object, e As System.EventArgs) Handles MyBase.FontChanged
        AdjustLayout()
    End Sub

    Private Sub boxProtect_FontChanged(sender As Object, e As System.EventArgs) Handles boxMove.FontChanged
        AdjustLayout()
    End Sub

    Private Sub boxProtect_LoadoutChanged(ByVal sender As Object) Handles boxMove.LoadoutChanged
        ' Sender becomes Me so the outer block, not the inner box, is reported.
        RaiseEvent LoadoutChanged(Me)
    End Sub

    Private Sub boxProtect_SizeChanged(sender As Object, e As System.EventArgs) Handles boxMove.SizeChanged
        AdjustLayout()
    End Sub

#End Region

#Region "Layout"
    Private Sub AdjustLayout()
        '-- Adjust the panel size
        pnlSurface.Padding = New Padding(MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)
        ' The panel's height follows the inner box. For example, a box 200 high with a border of 3
        ' gives a vertical padding of 6 and a client height of 206. The width is left as it is.
        pnlSurface.ClientSize = New Size(pnlSurface.ClientSize.Width, boxMove.Height + pnlSurface.Padding.Vertical)

        '-- Work out the desired size
        Dim iHt As Integer = 60
        ' The width is held to at least 60, so a panel 40 wide still reports a desired width of
        ' 60.
        If pnlSurface.Width > iHt Then iHt = pnlSurface.Width
        DesiredSize = New Size(iHt, pnlSurface.Size.Height)

        ' Setting ClientSize can raise SizeChanged and run this method again. The second pass
        ' computes the same sizes, so the layout settles.
        Me.ClientSize = New Size(ClientSize.Width, pnlSurface.Size.Height + MyExtraBottomPadding)
    End Sub

#End Region

#Region "Who talks to the outside world"
    ''' <summary>
    ''' Only refreshes the layout; no items are read or rebuilt here.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub

    Public Sub Rebuild()
        AdjustLayout()
    End Sub

#End Region

    Private MyBorderWidth As Integer = 3
    Private MyExtraBottomPadding As Integer = 1
End Class
