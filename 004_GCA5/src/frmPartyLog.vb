' Lets the user write one log entry and post copies of it to every character in a party. Setting
' CurrentParty starts a blank entry, and the change handlers copy control values into MyCurEntry
' unless the Refreshing flag shows the code itself is filling the controls. The first post creates
' one LogEntry per character, keyed by CharacterKey, and adds it to that character's campaign log;
' later posts copy edits onto those same entries. EntryNotSaved drives the warning labels and the
' close prompt, and window placement is kept in frmMain's window config except in tablet mode.
Imports System.ComponentModel

Public Class frmPartyLog

  ''' <summary>
  ''' True while code sets control values, so the change handlers neither write back into the entry
  ''' nor mark it unsaved.
  ''' </summary>
  Private Refreshing As Boolean = False
  Private EntryNotSaved As Boolean = False
  Private MyCurEntry As GCA5Engine.LogEntry
  Private MyCurParty As GCA5Engine.Party
  ''' <summary>
  ''' Stays empty until the first post; its count is how PostEntry and NotSaved tell a first post
  ''' from an update.
  ''' </summary>
  Private CurrentPartyEntries As New Collection

  ''' <summary>
  ''' Stays True unless the form is closed with the OK button.
  ''' </summary>
  Public Property Canceled As Boolean = True
  Public Property CurrentParty As GCA5Engine.Party
    Get
      Return MyCurParty
    End Get
    Set(value As GCA5Engine.Party)
      MyCurParty = value
      ' Resetting here drops the collection of posted entries, so later posts for the new party
      ' create fresh entries.
      NewEntry()
    End Set
  End Property

  Private Sub frmPartyLog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    'Save window placement unless in tablet mode
    If Not frmMain.DisplayConfig.InTabletMode Then
      frmMain.WindowsConfig.PartyLogState = Me.WindowState
      ' Bounds are stored only in the Normal state, so closing while maximized keeps the last
      ' restored size and position.
      If Me.WindowState = FormWindowState.Normal Then
        frmMain.WindowsConfig.PartyLogLocation = Me.Location
        frmMain.WindowsConfig.PartyLogSize = Me.Size
      End If
    End If

    If e.CloseReason = CloseReason.UserClosing AndAlso EntryNotSaved Then
      ' Only Yes lets the close go ahead; No and Cancel both keep the form open.
      Select Case MsgBox("Your changes are not saved. Do you want to close the window anyway?", MsgBoxStyle.YesNoCancel, "Not Saved")
        Case MsgBoxResult.Yes
        Case Else
          e.Cancel = True
      End Select
    End If
  End Sub

  Private Sub frmPartyLog_Load(sender As Object, e As EventArgs) Handles Me.Load
    'Restore window placement unless in tablet mode
    If frmMain.DisplayConfig.InTabletMode Then
      Me.WindowState = FormWindowState.Normal
      Me.Location = frmMain.Location
      Me.Size = frmMain.Size
    Else
      ' A zero width or height means no placement was saved, so the designer defaults are kept.
      If frmMain.WindowsConfig.PartyLogSize.Width > 0 AndAlso frmMain.WindowsConfig.PartyLogSize.Height > 0 Then
        Me.Location = frmMain.WindowsConfig.PartyLogLocation
        Me.Size = frmMain.WindowsConfig.PartyLogSize
      End If
      Me.WindowState = frmMain.WindowsConfig.PartyLogState
    End If
  End Sub

  Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
    blockExplainer.Hide()
    ' Persisted so NewEntry hides the explainer on later entries too.
    UIConfig.HidePartyLogExplainer = True
  End Sub

  Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
    Canceled = False
    Me.Close()
  End Sub

  Private Sub EnterTextBox(sender As Object, e As EventArgs) Handles txtCaption.Enter, txtMoney.Enter, txtCampaignDate.Enter, txtPoints.Enter, txtDate.Enter
    Dim box As TextBox = sender
    Dim sText As String = box.Text
    ' Shows a bare number while editing; ReplaceAll edits sText in place, so "$1,250.00" becomes
    ' "1250.00".
    If sText.StartsWith("$") Then
      GCA5Engine.modTools.ReplaceAll(sText, "$", "")
      GCA5Engine.modTools.ReplaceAll(sText, ",", "")
      box.Text = sText
    End If
    box.SelectionStart = 0
    box.SelectionLength = box.Text.Length
  End Sub

  Private Sub LeaveTextBox(sender As Object, e As EventArgs) Handles txtMoney.Leave, txtPoints.Leave
    sender.backcolor = Nothing
  End Sub

  Private Sub txtCaption_TextChanged(sender As Object, e As EventArgs) Handles txtCaption.TextChanged
    If Refreshing Then Exit Sub
    MyCurEntry.Caption = txtCaption.Text
    NotSaved()
  End Sub

  Private Sub txtDate_TextChanged(sender As Object, e As EventArgs) Handles txtDate.TextChanged
    If Refreshing Then Exit Sub
    MyCurEntry.EntryDate = txtDate.Text
    NotSaved()
  End Sub

  Private Sub txtCampaignDate_TextChanged(sender As Object, e As EventArgs) Handles txtCampaignDate.TextChanged
    If Refreshing Then Exit Sub
    MyCurEntry.CampaignDate = txtCampaignDate.Text
    NotSaved()
  End Sub

  Private Sub txtPoints_Validated(sender As Object, e As EventArgs) Handles txtPoints.Validated
    If Refreshing Then Exit Sub
    ' Modified is set only by user typing, so resetting it stops a later focus change without
    ' edits from flagging the entry again.
    If txtPoints.Modified Then
      txtPoints.Modified = False
      NotSaved()
    End If
    ' The follow-up check runs with Refreshing set, so reformatting the money box does not
    ' re-enter these handlers.
    If ValidPoints() Then RefreshPointsAndMoney()
  End Sub

  Private Sub rtfNotes_Validating(sender As Object, e As CancelEventArgs) Handles rtfNotes.Validating
    If Refreshing Then Exit Sub
    ' Notes are copied only when the box loses focus; ContentsChanged just flags the entry as
    ' unsaved.
    MyCurEntry.Notes = Me.rtfNotes.RTF
  End Sub

  Private Sub rtfNotes_TextChanged(sender As Object, e As EventArgs) Handles rtfNotes.ContentsChanged
    If Refreshing Then Exit Sub
    NotSaved()
  End Sub

  Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
    PostEntry()
  End Sub

  Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
    NewEntry()
  End Sub

  '// Common Utility ------------------------
  Private Function ValidPoints() As Boolean
    Dim Currency As Double = 0.0
    Dim sValue As String = ""
    Dim ErrText As String = "Points must be a valid number."
    Dim box As TextBox = txtPoints
    ' With no entry there is nothing to store, so the check passes and clears any earlier error.
    If MyCurEntry Is Nothing Then
      Errors.ClearError(ErrText)
      btnAdd.Enabled = True
      Return True
    End If
    sValue = box.Text
    ' On failure CharPoints keeps its last valid value.
    If NotValidNumber(sValue) Then
      Errors.AddError(ErrText, box)
      btnAdd.Enabled = False
      Return False
    Else
      Errors.ClearError(ErrText)
      btnAdd.Enabled = True
      Currency = CDbl(sValue)
      MyCurEntry.CharPoints = Currency
      Return True
    End If
  End Function

  ''' <summary>
  ''' A value fails if it is not numeric or if CDbl and Val disagree; "1,000" fails where CDbl reads
  ''' 1000 but Val stops at the comma and gives 1.
  ''' </summary>
  Private Function NotValidNumber(NumberText As String) As Boolean
    If IsNumeric(NumberText) Then
      Dim TempDouble As Double

      Try
        TempDouble = CDbl(NumberText)
      Catch ex As Exception
        ' A failed conversion leaves 0, which then fails unless Val also gives 0.
        TempDouble = 0.0
      End Try

      If TempDouble = Val(NumberText) Then Return False
    End If
    Return True
  End Function

  Private Sub RefreshPointsAndMoney()
    Refreshing = True
    ValidFormData()
    Refreshing = False
  End Sub

  Private Function ValidFormData() As Boolean
    Dim ValidData As Boolean = True
    ' Both checks always run, so both errors can show at once.
    If Not ValidPoints() Then ValidData = False
    If Not ValidMoney() Then ValidData = False
    btnAdd.Enabled = ValidData
    Return ValidData
  End Function

  Private Sub PostEntry()
    ' First post: each character gets its own copy of the entry, added to its campaign log.
    If CurrentPartyEntries.Count = 0 Then
      Dim CurChar As GCA5Engine.GCACharacter
      Dim AddEntry As GCA5Engine.LogEntry
      For Each CurChar In CurrentParty.Characters
        AddEntry = New GCA5Engine.LogEntry
        MyCurEntry.CopyTo(AddEntry)
        CurrentPartyEntries.Add(AddEntry, CurChar.CharacterKey)
        CurChar.Campaign.Log.Add(AddEntry)
        ' Recalculates so the character reflects the new entry's points and money.
        CurChar.Calculate()
      Next
    Else
      Dim CurChar As GCA5Engine.GCACharacter
      Dim AddEntry As GCA5Engine.LogEntry
      For Each CurChar In CurrentParty.Characters
        ' Later posts overwrite the entries made on the first post instead of adding duplicates.
        AddEntry = CurrentPartyEntries.Item(CurChar.CharacterKey)
        MyCurEntry.CopyTo(AddEntry)
        CurChar.Calculate()
      Next
    End If
    EntryNotSaved = False
    warnNotSaved.Hide()
    warnSaved.Show()
  End Sub

  Private Sub NewEntry()
    ' A new collection detaches this form from entries already posted, which stay in the
    ' characters' logs.
    CurrentPartyEntries = New Collection
    MyCurEntry = New GCA5Engine.LogEntry
    MyCurEntry.Caption = "Party Log Entry"
    If UIConfig.HidePartyLogExplainer Then blockExplainer.Hide()
    Refreshing = True
    txtCaption.Text = MyCurEntry.Caption
    txtDate.Text = MyCurEntry.EntryDate
    txtCampaignDate.Text = MyCurEntry.CampaignDate
    txtPoints.Text = MyCurEntry.CharPoints
    txtMoney.Text = "$" & Format(MyCurEntry.CharMoney, GCA5Engine.modConstants.MoneyFormat)
    ' Notes that are not valid RTF make the Rtf setter raise ArgumentException, so they are shown
    ' as plain text.
    Try
      Me.rtfNotes.RTF = MyCurEntry.Notes
    Catch ex As ArgumentException
      Me.rtfNotes.Text = MyCurEntry.Notes
    Catch ex As Exception
      MsgBox("AssignRTFNotes: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
      GCA5Engine.modUIAssistance.Notify("AssignRTFNotes: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, GCA5Engine.Priority.Normal)
    End Try
    ' Also writes the points and money into the entry and shows the money in its formatted form.
    ValidFormData()
    Refreshing = False
    warnSaved.Hide()
    warnNotSaved.Text = "Entry not yet posted."
    warnNotSaved.Show()
  End Sub

  Private Sub NotSaved()
    EntryNotSaved = True
    warnSaved.Hide()
    ' The message tells apart an entry never posted from a posted one with newer edits.
    If CurrentPartyEntries.Count = 0 Then
      warnNotSaved.Text = "Entry not yet posted."
    Else
      warnNotSaved.Text = "Changes not saved."
    End If
    warnNotSaved.Show()
  End Sub

  Private Sub txtMoney_Validated(sender As Object, e As EventArgs) Handles txtMoney.Validated
    If Refreshing Then Exit Sub
    If txtMoney.Modified Then
      txtMoney.Modified = False
      NotSaved()
    End If
    If ValidMoney() Then RefreshPointsAndMoney()
  End Sub

  Private Function ValidMoney() As Boolean
    Dim Currency As Double = 0.0
    Dim sValue As String = ""
    Dim ErrText As String = "Money must be a valid number."
    Dim box As TextBox = txtMoney
    If MyCurEntry Is Nothing Then
      Errors.ClearError(ErrText)
      btnAdd.Enabled = True
      Return True
    End If
    sValue = box.Text
    ' Removes the formatting added by this function so a displayed "$1,250.00" checks as 1250.00.
    GCA5Engine.modTools.ReplaceAll(sValue, "$", "")
    GCA5Engine.modTools.ReplaceAll(sValue, ",", "")
    If NotValidNumber(sValue) Then
      Errors.AddError(ErrText, box)
      btnAdd.Enabled = False
      Return False
    Else
      Errors.ClearError(ErrText)
      btnAdd.Enabled = True
      Currency = CDbl(sValue)
      MyCurEntry.CharMoney = Currency
      ' Shown with a "$" prefix; EnterTextBox strips it again when the box gets focus.
      box.Text = "$" & Format(Currency, GCA5Engine.modConstants.MoneyFormat)
      Return True
    End If
  End Function

End Class
