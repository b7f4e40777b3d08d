' Handles the options dialog's events: loading restores window placement, records the engine's
' current children-sort and directory settings, builds the sheet and PDF controls, loads the
' party, and refreshes the form. SetPartyInfo fills MyCharOptions in the same order as
' MyParty.Characters, so a list index maps to both collections by adding one. Choosing a character
' stores the edits of the previous one before switching. OK saves and clears Canceled; Cancel and
' the window's close box only close. On closing, the window placement is written back to
' frmMain.WindowsConfig.
Imports GCA5Engine

Partial Public Class frmOptions
  Inherits System.Windows.Forms.Form

#Region "Form Controls"
#End Region

#Region "Attributes"

  'keep a copy of current values for children sorting

  'Directory Attributes

#End Region

#Region "Form Comtrol Methods"
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Close()
  End Sub

  ''' <summary>
  ''' SaveOptions runs before Canceled is cleared, and only this path clears it.
  ''' </summary>
  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    SaveOptions()
    Canceled = False
    Close()
  End Sub

  Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
    ResetCurCharOptions()
  End Sub

  Private Sub frmOptions_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
  End Sub

  ''' <summary>
  ''' In tablet mode the form is sized to the main window, so its placement is not stored. Location
  ''' and size are stored only in the Normal state, so maximized or minimized bounds never replace
  ''' the restore bounds.
  ''' </summary>
  Private Sub frmOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If frmMain.DisplayConfig.InTabletMode Then Exit Sub

    frmMain.WindowsConfig.OptionsState = Me.WindowState
    If Me.WindowState = FormWindowState.Normal Then
      frmMain.WindowsConfig.OptionsLocation = Me.Location
      frmMain.WindowsConfig.OptionsSize = Me.Size
    End If
  End Sub

  Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If frmMain.DisplayConfig.InTabletMode Then
      Me.WindowState = FormWindowState.Normal
      Me.Location = frmMain.Location
      Me.Size = frmMain.Size
    Else
      ' The saved bounds are applied only when both width and height are positive, so a zero size
      ' keeps the form's own layout. The saved window state is applied after the bounds in every
      ' case.
      If frmMain.WindowsConfig.OptionsSize.Width > 0 Then
        If frmMain.WindowsConfig.OptionsSize.Height > 0 Then
          Me.Location = frmMain.WindowsConfig.OptionsLocation
          Me.Size = frmMain.WindowsConfig.OptionsSize
        End If
      End If
      Me.WindowState = frmMain.WindowsConfig.OptionsState
    End If

    ' Hiding Errors raises VisibleChanged, and SetErrorsSize is also called directly to set the
    ' panel for the current error count.
    Errors.Hide()

    SetErrorsSize()

    MySelectedChildrenSortOrder = EngineConfig.ChildrenSortOrder
    OriginalChildrenGroupByType = EngineConfig.ChildrenGroupByType
    OriginalChildrenSortOrder = EngineConfig.ChildrenSortOrder
    OriginalChildrenSortByName = EngineConfig.ChildrenSortByName
    OriginalChildrenSortByPoints = EngineConfig.ChildrenSortByPoints
    OriginalChildrenSortByTag = EngineConfig.ChildrenSortByTag
    OriginalChildrenTagForSorting = EngineConfig.ChildrenTagForSorting

    BaseMyDocsFolder = EngineConfig.BaseMyDocsFolder
    UserPluginBin = EngineConfig.UserPluginBin
    UserLibraryBin = EngineConfig.UserLibraryBin
    UserBookBin = EngineConfig.UserBookBin
    UserCharacterBin = EngineConfig.UserCharacterBin
    UserImageBin = EngineConfig.UserImageBin

    BuildPDFStuff()

    BuildSheetsCombo()
    BuildAltSheetsList()
    ' SetPartyInfo has to run before any character is selected, because
    ' lstChars_SelectedIndexChanged reads MyParty and MyCharOptions.
    SetPartyInfo()

    ResizeOptionBlocks()
    RefreshForm()
  End Sub

  Private Sub frmOptions_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
  End Sub

  Private Sub FlowLayoutPanel1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Resize
  End Sub

  Private Sub lstChars_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstChars.SelectedIndexChanged
    ' Storing first saves the controls' values to the character that was selected before this
    ' change.
    StoreCurCharOptions()
    If lstChars.SelectedIndex < 0 Then
      MySelectedChar = Nothing
      MySelectedCharOptions = Nothing
    Else
      ' VB Collection items start at 1, so list index 0 maps to item 1 of both MyParty.Characters
      ' and MyCharOptions.
      MySelectedChar = MyParty.Characters.Item(lstChars.SelectedIndex + 1)
      MySelectedCharOptions = MyCharOptions.Item(lstChars.SelectedIndex + 1)
    End If
    RefreshCurrentCharacterOptions()
  End Sub

  Private Sub cmbChildrenSortOrder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbChildrenSortOrder.SelectedIndexChanged
    ' Refreshing is checked so that changes made while the form fills its controls are ignored.
    If Refreshing Then Exit Sub

    If cmbChildrenSortOrder.SelectedIndex < 0 Then Exit Sub
    ' The stored value is one less than the combo index: index 0 gives -1 and index 3 gives 2.
    MySelectedChildrenSortOrder = cmbChildrenSortOrder.SelectedIndex - 1

    RefreshForm()
  End Sub

  Private Sub txtBasePoints_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBasePoints.Validated
    ' Validation runs only for user edits, not while the form is refreshing.
    If Refreshing Then Exit Sub
    If Not ValidBasePoints() Then Exit Sub
  End Sub
  Private Sub txtDisadLimit_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDisadLimit.Validated
    If Refreshing Then Exit Sub
    If Not ValidDisadLimit() Then Exit Sub
  End Sub
  Private Sub txtQuirkLimit_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuirkLimit.Validated
    If Refreshing Then Exit Sub
    If Not ValidQuirkLimit() Then Exit Sub
  End Sub
  Private Sub txtRuleOf_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRuleOf.Validated
    If Refreshing Then Exit Sub

    If Not ValidRuleOf() Then Exit Sub
  End Sub

  Private Sub txtCharRuleOf_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCharRuleOf.Validated
    If Refreshing Then Exit Sub
    If Not ValidCharRuleOf() Then Exit Sub
  End Sub

  Private Sub LeaveTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
      txtBasePoints.Leave, txtDisadLimit.Leave, txtQuirkLimit.Leave, _
      txtRuleOf.Leave, txtTL.Leave

    ' The colour is reset through late binding on sender when focus leaves any of the listed
    ' boxes.
    sender.backcolor = Nothing
  End Sub

  Private Sub Errors_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Errors.VisibleChanged
    SetErrorsSize()
  End Sub

  Private Sub SetErrorsSize()
    ' The errors panel is shown only while Errors holds at least one error. pnlButtons is sent
    ' back after pnlErrors, so it ends up behind it in z-order.
    If Errors.ErrorsCount > 0 Then
      pnlErrors.Visible = True
      pnlErrors.SendToBack()
      pnlButtons.SendToBack()
    Else
      pnlErrors.Visible = False
    End If
  End Sub

#End Region

#Region "Party Code"

  ''' <summary>
  ''' A CharacterOptions is built for each party character and added in the same order, which keeps
  ''' the two collections aligned by position.
  ''' </summary>
  Private Sub SetPartyInfo()
    Dim CurChar As GCACharacter
    Dim NewCharOptions As CharacterOptions

    MyParty = frmMain.Sys.GetParty
    MyCharOptions = New Collection
    For Each CurChar In MyParty.Characters
      NewCharOptions = New CharacterOptions(CurChar)
      MyCharOptions.Add(NewCharOptions)
    Next
  End Sub

#End Region

End Class
