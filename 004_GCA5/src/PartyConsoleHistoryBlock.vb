Imports GCA5Engine
''' <summary>
''' Lists a console's HP/FP adjustments, one line each, with buttons to delete the selected one or
''' clear them all. Removing adjustments changes the current HP and FP, so AdjustmentMade is raised.
''' </summary>
Public Class PartyConsoleHistoryBlock

    ''' <summary>
    ''' Set only through ConsoleBlockData. While it is Nothing, AdjustLayout skips FillHistory and
    ''' the list is left as it is.
    ''' </summary>
    Private MyChar As GCACharacter
    Private MyConsoleBlockData As GMConsoleContainer
    Private MyColorProfile As BoxSettingsTraits

    Public Event AdjustmentMade(ByVal sender As Object)

    Public Property ConsoleBlockData() As GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GMConsoleContainer)
            MyConsoleBlockData = value
            ' Setting Nothing stores it but skips AdjustLayout, so MyChar and the lines already
            ' shown stay until the next layout pass.
            If MyConsoleBlockData Is Nothing Then Exit Property
            MyChar = MyConsoleBlockData.Character
            AdjustLayout()
        End Set
    End Property

    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            ' Every setter here calls AdjustLayout, which also rebuilds the list, so setting
            ' several properties rebuilds it several times.
            AdjustLayout()
        End Set
    End Property
    Private MyTitle As String = "History"

    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            AdjustLayout()
        End Set
    End Property
    Private MyBorderWidth As Integer = 3

    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
            AdjustLayout()
        End Set
    End Property
    Private MyExtraBottomPadding As Integer = 1

    ''' <summary>
    ''' Recomputed on each AdjustLayout. Example: two 75-pixel buttons and a border of 3 give a
    ''' width of 75 + 75 + 12 + 6 = 168. The height is the current height.
    ''' </summary>
    Public Property DesiredSize As New Size(0, 0)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyColorProfile = EngineConfig.SystemBoxColors.LibraryTraitColors
    End Sub

    ''' <summary>
    ''' Handles Resize as well as FontChanged, so each resize also refills the list.
    ''' </summary>
    Private Sub PartyConsoleHistoryBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged, Me.Resize
        AdjustLayout()
    End Sub

    Private Sub AdjustLayout()
        If MyColorProfile IsNot Nothing Then
            lblHeader.BackColor = MyColorProfile.TitleBackColor
            lblHeader.ForeColor = MyColorProfile.TitleForeColor
            pnlSurface.BackColor = MyColorProfile.BorderColor
        End If
        lblHeader.Text = MyTitle
        lblHeader.Height = Me.Font.Height + 6
        pnlSurface.Padding = New Padding(MyBorderWidth)
        ' Leaves ExtraBottomSpacing pixels below the surface. Math.Max keeps the height at zero or
        ' more when the control is shorter than that spacing.
        pnlSurface.Height = Math.Max(0, Me.Height - MyExtraBottomPadding)
        If MyChar IsNot Nothing Then FillHistory()
        DesiredSize = New Size(btnClear.Width + btnDelete.Width + 12 + pnlSurface.Padding.Horizontal, Me.Height)
    End Sub

    Private Shared Function AdjustmentText(ByVal a As GMConsoleAdjustment) As String
        ' The three format sections cover positive, negative and zero: a sum of 3 shows as "+3",
        ' -4 as "-4" and 0 as "0". {2:g} is the general date with short time.
        Return String.Format("HP {0:+0;-0;0}  FP {1:+0;-0;0}   {2:g}", a.HPplus + a.HPminus, a.FPplus + a.FPminus, a.ChangeApplied)
    End Function

    ''' <summary>Rebuilds the list from the console's adjustments, in newest-first or oldest-first order.</summary>
    Private Sub FillHistory()
        If MyConsoleBlockData Is Nothing Then Exit Sub
        lstBox.BeginUpdate()
        lstBox.Items.Clear()
        ' The adjustments are copied first, so Reverse reorders only this local list.
        Dim Items As New List(Of GMConsoleAdjustment)
        For Each a As GMConsoleAdjustment In MyConsoleBlockData.Adjustments
            Items.Add(a)
        Next
        If MyConsoleBlockData.ShowNewHistoryAtTop Then Items.Reverse()
        For Each a As GMConsoleAdjustment In Items
            lstBox.Items.Add(New HistoryLine(a))
        Next
        lstBox.EndUpdate()
        ' After a rebuild nothing is selected, so Delete stays disabled until SelectedIndexChanged
        ' sees a selection.
        btnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Wraps an adjustment so the list shows its text through ToString while btnDelete_Click can
    ''' still get the object back.
    ''' </summary>
    Private Class HistoryLine
        Public ReadOnly Adjustment As GMConsoleAdjustment
        Public Sub New(ByVal a As GMConsoleAdjustment)
            Adjustment = a
        End Sub
        Public Overrides Function ToString() As String
            Return AdjustmentText(Adjustment)
        End Function
    End Class

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        btnDelete.Enabled = lstBox.SelectedIndex >= 0
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lstBox.SelectedItem Is Nothing Then Exit Sub
        ' FillHistory adds only HistoryLine items, so the cast holds for any selected item.
        MyConsoleBlockData.RemoveAdjustment(DirectCast(lstBox.SelectedItem, HistoryLine).Adjustment)
        ' The list is rebuilt before the event is raised, so handlers see it already updated.
        AdjustLayout()
        RaiseEvent AdjustmentMade(Me)
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Removes every adjustment at once, with no confirmation.
        MyConsoleBlockData.ResetAdjustments()
        AdjustLayout()
        RaiseEvent AdjustmentMade(Me)
    End Sub

    ''' <summary>
    ''' Lets the owner refresh the list after adjustments change elsewhere.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub
End Class
