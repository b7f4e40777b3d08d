' A dialog that edits a GMConsoleContainer describing a party console block: its columns, block
' border width, column borders, header and box colours, and two optional blocks. Assigning
' FormData calls RefreshForm, which rebuilds one usrBuildPartyColumn per column and loads the
' option controls, with the Refreshing flag stopping the change handlers from writing back. Each
' edit is written straight into that container and then ShowBuildVisual sends a copy of it to the
' preview. Column controls raise delete and shift events, and each of these changes the container
' and triggers a full rebuild. Canceled stays True unless OK closes the form.
Imports System.Windows.Forms
Imports GCA5Engine

Public Class frmPartyConsoleBlockDesigner
    ''' <summary>
    ''' True only while RefreshForm loads controls from MyForm, so the change events this fires
    ''' return early and do not write back or redraw the preview for every control.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Index into cmbBorderWidths, from 0 to 5, which selects one of the six padding values below.
    ''' </summary>
    Private MyBorderWidths As Integer = 0
    ''' <summary>
    ''' These six values pair with cmbBorderWidths indexes 0 to 5 in order. The index-to-width
    ''' Select below and the reverse Select in RefreshForm both depend on this order, so for example
    ''' index 2 gives a border width of 3.
    ''' </summary>
    Private NonePadding As Integer = 0
    Private FinePadding As Integer = 1
    Private NarrowPadding As Integer = 3
    Private NormalPadding As Integer = 5
    Private WidePadding As Integer = 7
    Private JumboPadding As Integer = 9

    ''' <summary>
    ''' Starts True, so closing by btnCancel or the window frame reports a cancel, and only btnOK
    ''' clears it.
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

    Private MyForm As New GMConsoleContainer
    ''' <summary>
    ''' The setter replaces the container being edited and rebuilds the whole form from it. Later
    ''' edits change this same object.
    ''' </summary>
    Public Property FormData() As GMConsoleContainer
        Get
            Return MyForm
        End Get
        Set(ByVal value As GMConsoleContainer)
            MyForm = value
            RefreshForm()
        End Set
    End Property

    Private Sub radAttackAtTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Refreshing Then
            Return
        End If
        ChangeAttackModes()
    End Sub

    Private Sub radAttackAtBottom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Refreshing Then
            Return
        End If
        ChangeAttackModes()
    End Sub

    Private Sub chkAttackModes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAttackModes.CheckedChanged
        If Refreshing Then
            Return
        End If
        ChangeAttackModes()
    End Sub

    Private Sub radAtTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Refreshing Then
            Return
        End If
        ChangeHorizontalAttributes()
    End Sub

    Private Sub radAtBottom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Refreshing Then
            Return
        End If
        ChangeHorizontalAttributes()
    End Sub

    Private Sub chkAttributesHorizontal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAttributesHorizontal.CheckedChanged
        If Refreshing Then
            Return
        End If
        ChangeHorizontalAttributes()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Canceled = False
        Me.Close()
    End Sub

    Private Sub frmPartyConsoleBlockDesigner_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If frmMain.DisplayConfig.InTabletMode Then
        End If
    End Sub

    ''' <summary>
    ''' In tablet mode the dialog takes the main window's position and size instead of its own.
    ''' </summary>
    Private Sub frmPartyConsoleBlockDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        End If
        blockExplainer.Height += 1
        ' Once the user has dismissed the explainer, it stays hidden on later openings.
        If UIConfig.HidePartyConsoleDesignerExplainer Then
            blockExplainer.Hide()
        End If
    End Sub

    Private Sub btnAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddColumn.Click
        AddColumn()
    End Sub

    ''' <summary>
    ''' Any change to the checkbox, checked or unchecked, hides the explainer and records that in
    ''' UIConfig.
    ''' </summary>
    Private Sub chkExplainer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExplainer.CheckedChanged
        blockExplainer.Hide()
        UIConfig.HidePartyConsoleDesignerExplainer = True
    End Sub

    Private Sub cmbBorderWidths_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBorderWidths.SelectedIndexChanged
        If Refreshing Then
            Return
        End If
        MyBorderWidths = 0
        MyBorderWidths = cmbBorderWidths.SelectedIndex
        ' Case Else covers index 5 and any other value, including -1 when nothing is selected, so
        ' those all give JumboPadding.
        Select Case MyBorderWidths
            Case 0
                MyForm.BlockBorderWidth = NonePadding
            Case 1
                MyForm.BlockBorderWidth = FinePadding
            Case 2
                MyForm.BlockBorderWidth = NarrowPadding
            Case 3
                MyForm.BlockBorderWidth = NormalPadding
            Case 4
                MyForm.BlockBorderWidth = WidePadding
            Case Else
                MyForm.BlockBorderWidth = JumboPadding
        End Select
        ShowBuildVisual()
    End Sub

    Private Sub chkColBorders_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColBorders.CheckedChanged
        If Refreshing Then
            Return
        End If
        If chkColBorders.Checked Then
            MyForm.ColumnBorders = True
        Else
            MyForm.ColumnBorders = False
        End If
        ShowBuildVisual()
    End Sub

    Private Sub clrHeaderText_ColorChanged(ByVal NewColor As System.Drawing.Color) Handles clrHeaderText.ColorChanged
        If Refreshing Then
            Return
        End If
        MyForm.HeaderForeColor = NewColor
        ShowBuildVisual()
    End Sub

    Private Sub clrHeader_ColorChanged(ByVal NewColor As System.Drawing.Color) Handles clrHeader.ColorChanged
        If Refreshing Then
            Return
        End If
        MyForm.HeaderBackColor = NewColor
        ShowBuildVisual()
    End Sub

    Private Sub clrBox_ColorChanged(ByVal NewColor As System.Drawing.Color) Handles clrBox.ColorChanged
        If Refreshing Then
            Return
        End If
        MyForm.BoxColor = NewColor
        ShowBuildVisual()
    End Sub

    ''' <summary>
    ''' Handles BuildChanged from each column control. It only refreshes focus and the preview, and
    ''' leaves the column controls as they are.
    ''' </summary>
    Private Sub ColumnBuildChanged(ByVal sender As Object)
        ResizeContents()
        ShowBuildVisual()
    End Sub

    ''' <summary>
    ''' Rebuilds the column controls and option controls from MyForm. It returns without changes
    ''' when the container or its column list is Nothing.
    ''' </summary>
    Private Sub RefreshForm()
        If MyForm Is Nothing Then
            Return
        End If
        If MyForm.Columns Is Nothing Then
            Return
        End If
        Refreshing = True
        ' AutoScrollPosition reads back as negative offsets but is set with positive ones, so the
        ' saved point is negated when it is restored. Scrolling to the origin first lets the
        ' docked columns be laid out from the panel's left edge.
        Dim ScrollPosition As Point = pnlContent.AutoScrollPosition
        pnlContent.SuspendLayout()
        pnlContent.AutoScrollPosition = New Point(0, 0)
        ' Disposing a child control removes it from pnlContent.Controls, so the count falls and
        ' the loop ends.
        Do While pnlContent.Controls.Count > 0
            pnlContent.Controls(0).Dispose()
        Loop
        pnlContent.Controls.Clear()
        '  Add columns here
        Dim NewColumn As usrBuildPartyColumn
        Dim ColData As GMConsoleColumn
        For Each ColData In MyForm.Columns
            NewColumn = New usrBuildPartyColumn
            NewColumn.ColumnData = ColData
            AddHandler NewColumn.BuildChanged, AddressOf ColumnBuildChanged
            AddHandler NewColumn.DeleteMe, AddressOf DeleteColumn
            AddHandler NewColumn.ShiftColumnLeft, AddressOf ShiftColumnLeft
            AddHandler NewColumn.ShiftColumnRight, AddressOf ShiftColumnRight
            ' Back-reference from the data to its control, which AddColumn reads right after this
            ' rebuild.
            ColData.CurrentControl = NewColumn
            pnlContent.Controls.Add(NewColumn)
            ' Scales a 180-pixel width at the 8.25pt default font, so a 9.75pt font gives 180 *
            ' 9.75 / 8.25 ≈ 212.7, stored as 213.
            NewColumn.Width = (180 * Me.Font.Size) / 8.25
            NewColumn.Dock = DockStyle.Left
            ' BringToFront moves each new column to the front of the z-order, which WinForms docks
            ' last, so the columns appear left to right in the order of MyForm.Columns.
            NewColumn.BringToFront()
        Next
        pnlContent.ResumeLayout()
        pnlContent.AutoScrollPosition = New Point(-ScrollPosition.X, -ScrollPosition.Y)

        With MyForm
            ' Reverse of the combo mapping. A width that matches none of the six values leaves
            ' MyBorderWidths at its previous value.
            Select Case .BlockBorderWidth
                Case NonePadding
                    MyBorderWidths = 0
                Case FinePadding
                    MyBorderWidths = 1
                Case NarrowPadding
                    MyBorderWidths = 2
                Case NormalPadding
                    MyBorderWidths = 3
                Case WidePadding
                    MyBorderWidths = 4
                Case JumboPadding
                    MyBorderWidths = 5
            End Select
        End With
        cmbBorderWidths.SelectedIndex = MyBorderWidths
        chkColBorders.Checked = MyForm.ColumnBorders
        clrHeader.Color = MyForm.HeaderBackColor
        clrHeaderText.Color = MyForm.HeaderForeColor
        clrBox.Color = MyForm.BoxColor
        chkAttributesHorizontal.Checked = False
        If MyForm.ShowHorizontalAttributesBlock Then
            chkAttributesHorizontal.Checked = True
        End If
        chkAttackModes.Checked = False
        If MyForm.ShowAttackModesBlock Then
            chkAttackModes.Checked = True
        End If
        ' The flag is cleared before the preview is drawn, so the preview shows the fully loaded
        ' state once.
        Refreshing = False
        ShowBuildVisual()

    End Sub

    Private Sub ResizeContents()
        If MyForm Is Nothing Then
            Return
        End If
        If MyForm.Columns Is Nothing Then
            Return
        End If
        ' Only moves focus back to the current active control, and only when the container and its
        ' columns exist.
        Me.ActiveControl.Focus()
    End Sub

    ''' <summary>
    ''' The preview gets a new container filled by MyForm.CopyTo, not MyForm itself.
    ''' </summary>
    Private Sub ShowBuildVisual()
        Dim CurrentBlock As New GMConsoleContainer
        MyForm.CopyTo(CurrentBlock)
        blockVisual.ConsoleBlockData = CurrentBlock
    End Sub

    ''' <summary>
    ''' Order matters here: RefreshForm must run before CurrentControl is read, because the rebuild
    ''' is what creates the new column's control and sets that reference. The new column then gets
    ''' its first block and takes focus.
    ''' </summary>
    Public Sub AddColumn()

        Dim ColData As New GMConsoleColumn
        MyForm.AddColumn(ColData)
        RefreshForm()

        Dim CurrentColumn As usrBuildPartyColumn = ColData.CurrentControl
        CurrentColumn.AddBlock()
        ColData.CurrentControl.Focus()

        ShowBuildVisual()
    End Sub

    ''' <summary>
    ''' The sender is the column control that raised the event. Its data loses the control reference
    ''' before it is removed and the panel is rebuilt.
    ''' </summary>
    Private Sub DeleteColumn(ByVal sender As Object)
        Dim ColContent As usrBuildPartyColumn = sender
        Dim ColData As GMConsoleColumn = ColContent.ColumnData
        ColData.CurrentControl = Nothing
        MyForm.RemoveColumn(ColData)
        RefreshForm()
    End Sub

    Private Sub ShiftColumnLeft(ByVal sender As Object)
        Dim ColContent As usrBuildPartyColumn = sender
        Dim ColData As GMConsoleColumn = ColContent.ColumnData
        ColData.CurrentControl = Nothing
        ' The key is saved before the shift because the rebuild replaces every column control.
        ' SetColumnFocus then finds the moved column's new control by this key.
        Dim KeepLookin As String = ColData.CollectionKey
        MyForm.ShiftColumnLeft(ColData)
        RefreshForm()
        SetColumnFocus(KeepLookin)
    End Sub

    Private Sub ShiftColumnRight(ByVal sender As Object)
        Dim ColContent As usrBuildPartyColumn = sender
        Dim ColData As GMConsoleColumn = ColContent.ColumnData
        ColData.CurrentControl = Nothing
        Dim KeepLookin As String = ColData.CollectionKey
        MyForm.ShiftColumnRight(ColData)
        RefreshForm()
        SetColumnFocus(KeepLookin)
    End Sub

    ''' <summary>
    ''' Scans the panel's column controls and focuses each one whose data has the given key. If no
    ''' key matches, focus does not change.
    ''' </summary>
    Private Sub SetColumnFocus(ByVal FocusKey As String)
        Dim ColumnControl As Control
        Dim Column As usrBuildPartyColumn
        Dim ColData As GMConsoleColumn
        For Each ColumnControl In pnlContent.Controls
            If TypeOf ColumnControl Is usrBuildPartyColumn Then
                Column = ColumnControl
                ColData = Column.ColumnData
                If ColData.CollectionKey = FocusKey Then
                    ColumnControl.Focus()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the checkbox state into MyForm and redraws the preview. ChangeAttackModes does the
    ''' same for the attack-modes block.
    ''' </summary>
    Private Sub ChangeHorizontalAttributes()
        If chkAttributesHorizontal.Checked Then
            MyForm.ShowHorizontalAttributesBlock = True
        Else
            MyForm.ShowHorizontalAttributesBlock = False
        End If
        ShowBuildVisual()
    End Sub

    Private Sub ChangeAttackModes()
        If chkAttackModes.Checked Then
            MyForm.ShowAttackModesBlock = True
        Else
            MyForm.ShowAttackModesBlock = False
        End If
        ShowBuildVisual()
    End Sub

End Class
