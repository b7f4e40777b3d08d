''' <summary>
''' Dialog that lets the user check several entries from the ChooseListItem collection supplied
''' through Options, and validates the selection against a count range, a cost range or both.
''' Setting Options copies its list and applies the title; Load restores the saved window bounds and
''' fills the list. Each check change flows through UpdateDisplay, which recounts the totals, sets
''' the NumberOkay, CostOkay and AllOkay flags, and enables OK only when all of them pass. In FIFO
''' style, FIFOSelectedItems records the order of checks, so going over MaxNumber unchecks the
''' oldest pick. With DoRandom set, Shown picks random selections and hides the form without user
''' input.
''' </summary>
Public Class frmChooseMulti

    ''' <summary>
    ''' Bit flags tested against SelectByNumberOrByCost; a value of 3 turns on both the count check
    ''' and the cost check.
    ''' </summary>
    Const ByNumber As Integer = 1
    Const ByCost As Integer = 2

    ''' <summary>
    ''' Results of the last UpdateDisplay run; DoRandom reads them to decide whether to retry, so
    ''' they must be current before it starts.
    ''' </summary>
    Dim NumberOkay As Boolean = False
    Dim CostOkay As Boolean = False
    Dim AllOkay As Boolean = False

    ''' <summary>
    ''' Indices of checked rows in the order they were checked, keyed "k" plus the index so Contains
    ''' and Remove can find them; position 1 holds the oldest entry.
    ''' </summary>
    Private FIFOSelectedItems As Collection
    ''' <summary>
    ''' When True and MaxNumber is nonzero, going over MaxNumber drops the earliest check instead of
    ''' only turning OK off; UpdateList also uses it to choose round boxes.
    ''' </summary>
    Private _FIFOStyle As Boolean = True

    Public Property FIFOStyle() As Boolean
        Get
            Return _FIFOStyle
        End Get
        Set(value As Boolean)
            _FIFOStyle = value
        End Set
    End Property

    Private MyListItems As Collection

    Private MyOptions As GCA5Engine.DialogOptions_Choose

    Public Property Options() As GCA5Engine.DialogOptions_Choose
        Get
            Return MyOptions
        End Get
        Set(ByVal value As GCA5Engine.DialogOptions_Choose)
            ' Only the title and explainer are applied here, because the list itself is filled by
            ' UpdateList during Load, so Options has to be set before the form is shown.
            MyOptions = value
            MyListItems = MyOptions.ListItems
            UpdateForm()
        End Set
    End Property

    ''' <summary>
    ''' Starts True, so closing the window any way other than OK is reported as a cancel.
    ''' </summary>
    Private _Canceled As Boolean = True

    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal value As Boolean)
            _Canceled = value
        End Set
    End Property

    Private Sub frmChooseMulti_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Location and size are saved only in the Normal state, so a maximized or minimized close
        ' keeps the last normal bounds for the next Load.
        frmMain.WindowsConfig.ChooseMultiState = Me.WindowState
        If Me.WindowState = FormWindowState.Normal Then
            frmMain.WindowsConfig.ChooseMultiLocation = Me.Location
            frmMain.WindowsConfig.ChooseMultiSize = Me.Size
        End If
    End Sub

    Private Sub frmChooseMulti_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A zero width or height means no bounds were saved yet, so the designer defaults are
        ' kept.
        If frmMain.WindowsConfig.ChooseMultiSize.Width > 0 Then
            If frmMain.WindowsConfig.ChooseMultiSize.Height > 0 Then
                Me.Location = frmMain.WindowsConfig.ChooseMultiLocation
                Me.Size = frmMain.WindowsConfig.ChooseMultiSize
            End If
        End If
        Me.WindowState = frmMain.WindowsConfig.ChooseMultiState
        UpdateList()
    End Sub

    Private Sub frmChooseMulti_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs after Load, so the flags already reflect the preselected items; if those satisfy
        ' the limits, DoRandom changes nothing.
        If MyOptions.DoRandom Then
            DoRandom()
            Canceled = False
            MyOptions.WasCanceled = False
            Me.Hide()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim MyChoice As GCA5Engine.ChooseListItem

        ' Every item is cleared first, so items unchecked in the list end up unselected in the
        ' caller's collection instead of keeping their old state.
        For Each MyChoice In MyListItems
            MyChoice.Selected = False
        Next

        For Each MyChoice In lstChoicesNew.SelectedItems
            MyChoice.Selected = True
        Next

        Canceled = False
        MyOptions.WasCanceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
        MyOptions.WasCanceled = True
        Me.Hide()
    End Sub

    Private Sub lstChoicesNew_CheckChanged(ByVal IndexChanged As Integer, ByVal sender As Object) Handles lstChoicesNew.CheckChanged
        Dim Choice As GCA5Engine.ChooseListItem
        ' The list's default indexer returns the check state, while Item returns the
        ' ChooseListItem, which is updated to match it.
        Choice = lstChoicesNew.Item(IndexChanged)
        Choice.Selected = lstChoicesNew(IndexChanged)
        ' A newly checked index is appended, which keeps the collection in check order; unchecking
        ' removes its key so it no longer counts toward the FIFO limit.
        If FIFOSelectedItems.Contains("k" & IndexChanged) Then
            If Choice.Selected = False Then
                FIFOSelectedItems.Remove("k" & IndexChanged)
            End If
        Else
            FIFOSelectedItems.Add(IndexChanged, "k" & IndexChanged)
        End If
        UpdateDisplay()
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        MyOptions = New GCA5Engine.DialogOptions_Choose
        MyListItems = New Collection
        FIFOSelectedItems = New Collection
    End Sub

    Private Sub UpdateForm()
        If String.IsNullOrWhiteSpace(MyOptions.FormTitle) = False Then
            Me.Text = MyOptions.FormTitle
        End If
        If String.IsNullOrWhiteSpace(MyOptions.FormExplainer) = False Then
            lblTextNew.Text = MyOptions.FormExplainer
        End If
    End Sub

    Private Sub UpdateList()
        Dim MyChoice As GCA5Engine.ChooseListItem
        ' A nonzero MaxNumber converts to True, so round boxes follow FIFOStyle only when an upper
        ' count limit exists.
        If MyOptions.MaxNumber Then
            lstChoicesNew.UseRoundBoxes = FIFOStyle
        End If

        lstChoicesNew.BeginUpdate()
        lstChoicesNew.ClearItems()
        For Each MyChoice In MyListItems
            lstChoicesNew.AddItem(MyChoice, MyChoice.Selected)
            ' ItemCount is read after AddItem, so the stored index is the list's count at that
            ' moment.
            If MyChoice.Selected Then FIFOSelectedItems.Add(lstChoicesNew.ItemCount, "k" & lstChoicesNew.ItemCount)
        Next

        lstChoicesNew.EndUpdate()

        UpdateDisplay()
    End Sub

    Private Sub UpdateDisplay()
        Dim Number As Integer = 0
        Dim Cost As Double = 0

        Dim Choice As GCA5Engine.ChooseListItem
        Dim WantNum As String = ""
        Dim WantCost As String = ""
        ' Only one entry is dropped per call, and each check change adds at most one. Example:
        ' with MaxNumber 3, checking rows 5, 2, 7 and then 4 gives four entries, so row 5 is
        ' unchecked and removed.
        If FIFOStyle Then
            Dim LostIndex As Integer = 0
            If FIFOSelectedItems.Count > MyOptions.MaxNumber And MyOptions.MaxNumber <> 0 Then
                LostIndex = FIFOSelectedItems.Item(1)
                Choice = lstChoicesNew.Item(LostIndex)
                Choice.Selected = False
                FIFOSelectedItems.Remove(1)
                lstChoicesNew(LostIndex) = False
            End If
        End If
        ' Totals are recomputed from MyListItems rather than from the list control, so they
        ' reflect the Selected flags changed just above.
        For Each Choice In MyListItems
            If Choice.Selected Then
                Number += 1
                Cost += Choice.Cost
            End If
        Next
        NumberOkay = False
        ' Branch order matters here. Min 0 with max 0 lands in the exactly branch, so the at-least
        ' branch is reached only for a positive minimum with a zero maximum; for example, min 2
        ' and max 0 give "Want: at least 2". A minimum above a nonzero maximum falls through and
        ' passes.
        If (MyOptions.SelectByNumberOrByCost And ByNumber) Then
            If MyOptions.MinNumber < MyOptions.MaxNumber Then
                WantNum = "Want: " & MyOptions.MinNumber & " to " & MyOptions.MaxNumber
                If Number >= MyOptions.MinNumber And Number <= MyOptions.MaxNumber Then
                    NumberOkay = True
                End If
            ElseIf MyOptions.MinNumber = MyOptions.MaxNumber Then
                WantNum = "Want: exactly " & MyOptions.MaxNumber
                If Number = MyOptions.MaxNumber Then
                    NumberOkay = True
                End If
            ElseIf MyOptions.MaxNumber = 0 Then
                WantNum = "Want: at least " & MyOptions.MinNumber
                If Number >= MyOptions.MinNumber Then
                    NumberOkay = True
                End If
            Else
                WantNum = "Want: I don't know."
                NumberOkay = True
            End If
        Else
            WantNum = ""
            NumberOkay = True
        End If
        CostOkay = False
        ' Same rules as the count check, applied to the summed Cost values as Doubles; for
        ' example, min 10 and max 10 need a total of exactly 10.
        If (MyOptions.SelectByNumberOrByCost And ByCost) Then
            If MyOptions.MinCost < MyOptions.MaxCost Then
                WantCost = "Want: " & MyOptions.MinCost & " to " & MyOptions.MaxCost
                If Cost >= MyOptions.MinCost And Cost <= MyOptions.MaxCost Then
                    CostOkay = True
                End If
            ElseIf MyOptions.MinCost = MyOptions.MaxCost Then
                WantCost = "Want: exactly " & MyOptions.MaxCost
                If Cost = MyOptions.MaxCost Then
                    CostOkay = True
                End If
            ElseIf MyOptions.MaxCost = 0 Then
                WantCost = "Want: at least " & MyOptions.MinCost
                If Cost >= MyOptions.MinCost Then
                    CostOkay = True
                End If
            Else
                WantCost = "Want: I don't know."
                CostOkay = True
            End If
        Else
            WantCost = ""
            CostOkay = True
        End If

        AllOkay = False
        If NumberOkay = True And CostOkay = True Then
            AllOkay = True
        End If

        lblHaveNumber.Text = "Items: Have: " & Number
        lblWantNumber.Text = WantNum
        ' The want label is placed 2 pixels to the right of the have label, whose width changes
        ' with its text.
        lblWantNumber.Left = lblHaveNumber.Left + lblHaveNumber.Width + 2
        pnlNumber.BackColor = SystemColors.Window
        If NumberOkay = False Then
            lblHaveNumber.ForeColor = Color.Red
            lblItemsOK.ImageIndex = 1
        Else
            lblHaveNumber.ForeColor = Color.Green
            lblItemsOK.ImageIndex = 0
        End If
        ' An empty want text means the count check is off, so its panel is hidden rather than
        ' shown as passing.
        If WantNum <> "" Then
            pnlNumber.Visible = True
            pnlNumber.Enabled = True
        Else
            pnlNumber.Visible = False
            pnlNumber.Enabled = False
        End If

        lblHaveCost.Text = "Cost: Have: " & Cost
        lblWantCost.Text = WantCost
        lblWantCost.Left = lblHaveCost.Left + lblHaveCost.Width + 2
        pnlCost.BackColor = SystemColors.Window
        If CostOkay = False Then
            lblHaveCost.ForeColor = Color.Red
            lblCostsOK.ImageIndex = 1
        Else
            lblHaveCost.ForeColor = Color.Green
            lblCostsOK.ImageIndex = 0
        End If
        If WantCost <> "" Then
            pnlCost.Visible = True
            pnlCost.Enabled = True
        Else
            pnlCost.Visible = False
            pnlCost.Enabled = False
        End If

        ' This is the only place OK is enabled or disabled, so every change to the selection has
        ' to end with a call to UpdateDisplay.
        If AllOkay = True Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub DoRandom()
        Dim Choice As GCA5Engine.ChooseListItem
        Dim Iteration As Integer = 0
        Dim Pick As Integer
        Dim InList As Integer
        Dim Times As Integer
        Dim X As Integer

        InList = MyListItems.Count
        Randomize()

        Me.Cursor = Cursors.WaitCursor
        ' Each pass clears every item, draws a new random set and lets UpdateDisplay reset the
        ' flags checked at the top of the next pass. After 1000 failed passes the user is notified
        ' and the last draw stays selected.
        Do While Iteration <= 1000
            Iteration += 1
            If Iteration > 1000 Then
                GCA5Engine.Notify("Choice Dialog: " & MyOptions.FormTitle, GCA5Engine.Priority.Heading)
                GCA5Engine.Notify("Too many unsuccessful attempts were made to pick random choices. Attempt aborted.", GCA5Engine.Priority.Normal)
                Exit Do
            End If

            If AllOkay = True Then Exit Do

            If NumberOkay = False Or CostOkay = False Then
                For Each Choice In MyListItems
                    Choice.Selected = False
                Next
                ' Times runs from MinNumber to MinNumber + MaxNumber - 1 (the list size stands in
                ' for a MaxNumber of zero when only the cost is checked). For example, min 2 and
                ' max 3 give 2 to 4 draws. Draws can repeat, so fewer items may end up selected,
                ' and the outer loop then retries.
                Times = MyOptions.MinNumber + Int(If(MyOptions.MaxNumber = 0 AndAlso (MyOptions.SelectByNumberOrByCost And ByNumber) = 0, InList, MyOptions.MaxNumber) * Rnd())
                For X = 1 To Times
                    ' Rnd returns a value in [0, 1), so Pick runs from 0 to InList - 1 and the +1
                    ' maps it onto the 1-based Collection; for example, 5 items and Rnd 0.93 give
                    ' Pick 4, which is item 5.
                    Pick = Int(InList * Rnd())
                    Choice = MyListItems.Item(Pick + 1)
                    ' An item with an empty display name is not selected, and the counter is
                    ' stepped back so that draw is repeated.
                    If Choice.DisplayName = "" Then
                        X -= 1
                    Else
                        Choice.Selected = True
                    End If
                Next
                UpdateDisplay()
            End If
        Loop
        Me.Cursor = Cursors.Default
    End Sub
End Class
