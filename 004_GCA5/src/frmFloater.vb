''' <summary>
''' The floating tool window of frmMain: Edit, Modifiers, Increment and Decrement for the traits
''' selected in the trait lists, which hand their selection over through SetSelectedItems.
''' </summary>
Public Class frmFloater

    Private MySelectedItems As GCA5Engine.SortedTraitCollection

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' The tools' designer size shows all the buttons (their PreferredSize is tiny under Mono).
        ClientSize = EditTools.Size
        ' Zeros mean no placement was saved yet, so the default start position is kept.
        If frmMain.WindowsConfig.FloaterSize.Width > 0 AndAlso frmMain.WindowsConfig.FloaterSize.Height > 0 Then
            StartPosition = FormStartPosition.Manual
            Location = frmMain.WindowsConfig.FloaterLocation
            Size = frmMain.WindowsConfig.FloaterSize
        End If
        EnableTools(False)
    End Sub

    ''' <summary>Remembers where the user put the window, and its size, while it shows in the Normal state.</summary>
    Private Sub frmFloater_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move, Me.Resize
        If Not Visible OrElse WindowState <> FormWindowState.Normal Then Exit Sub
        frmMain.WindowsConfig.FloaterLocation = Location
        frmMain.WindowsConfig.FloaterSize = Size
    End Sub

    ''' <summary>
    ''' Takes the new selection; the tools are enabled while it holds any trait, and the window is
    ''' shown unless the user closed it.
    ''' </summary>
    Public Sub SetSelectedItems(ByVal SelectedItems As GCA5Engine.SortedTraitCollection)
        MySelectedItems = SelectedItems
        EnableTools(MySelectedItems IsNot Nothing AndAlso MySelectedItems.Count > 0)
        If MySelectedItems IsNot Nothing AndAlso MySelectedItems.Count > 0 AndAlso Not frmMain.WindowsConfig.FloaterClosed Then Show()
    End Sub

    Private Sub EnableTools(ByVal Enabled As Boolean)
        EditTools.ButtonEditEnabled = Enabled
        EditTools.ButtonModifiersEnabled = Enabled
        EditTools.ButtonIncrementEnabled = Enabled
        EditTools.ButtonDecrementEnabled = Enabled
    End Sub

    Private Sub EditTools_EditButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles EditTools.EditButtonClick
        frmMain.EditItems(MySelectedItems)
    End Sub

    Private Sub EditTools_ModifiersButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles EditTools.ModifiersButtonClick
        frmMain.EditMods(MySelectedItems)
    End Sub

    Private Sub EditTools_IncrementButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles EditTools.IncrementButtonClick
        ChangeLevels(True)
    End Sub

    Private Sub EditTools_DecrementButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles EditTools.DecrementButtonClick
        ChangeLevels(False)
    End Sub

    Private Sub ChangeLevels(ByVal Up As Boolean)
        If MySelectedItems Is Nothing Then Exit Sub
        For Each Trait As GCA5Engine.GCATrait In MySelectedItems
            If Up Then Trait.Increment() Else Trait.Decrement()
        Next
        frmMain.RefreshCharDisplay()
    End Sub

    ''' <summary>Closing only hides the window and remembers that the user closed it.</summary>
    Private Sub frmFloater_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            frmMain.WindowsConfig.FloaterClosed = True
            Hide()
        End If
    End Sub

End Class
