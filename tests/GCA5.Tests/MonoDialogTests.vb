' Dialogs that must not end the program under Mono, opened through frmMain's own handlers and
' driven (through the fixture's DialogAction) as a user would.
Imports GCA5
Imports GCA5Engine
Imports Xunit

''' <summary>
''' The "Main window" collection keeps these tests from running in parallel with the other classes
''' in that collection, which share the one MainWindow.
''' </summary>
<Collection("Main window")>
Public Class MonoDialogTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        ' xUnit builds a new instance for each test, so Reset runs once before every test in this
        ' class.
        W.Reset()
        ' The window's Sys is fetched by name through W.Value; the CType throws if that value is
        ' no GCASystem.
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    ''' <summary>Runs Show on the window; the T it shows is driven by Act, then closed.</summary>
    Private Sub Drive(Of T As Form)(ByVal Show As Action, ByVal Act As Action(Of T))
        ' Before is kept so that it can be restored afterwards and so that every form Act does not
        ' close is still passed on to it.
        Dim Failure As Exception = Nothing, Before = W.DialogAction
        ' Act runs only for forms of type T. An exception from Act is stored and not let out of
        ' the handler, so it surfaces from Drive after the handler is restored.
        W.DialogAction = Sub(F)
                             Try
                                 If TypeOf F Is T Then Act(CType(F, T))
                             Catch ex As Exception
                                 Failure = ex
                             End Try
                             ' A form that Act closed is not visible and is not passed on. Forms
                             ' of other types, or a T still open because Act failed or left it, go
                             ' to the previous handler.
                             If F.Visible Then Before(F)
                         End Sub
        Try
            W.Run(Show)
        Finally
            ' This is in Finally, so a throwing Run still gives later tests the previous handler.
            W.DialogAction = Before
        End Try
        ' The message is T's name. A failure in Act is the inner exception ahead of the first
        ' error W recorded.
        If Failure IsNot Nothing OrElse W.Errors.Count > 0 Then Throw New Exception(GetType(T).Name, If(Failure, W.Errors(0)))
    End Sub

    <Fact>
    Public Sub AnErrorShownInADialogLeavesTheWindowWorking()
        Dim Shown = 0
        Drive(Of frmOptions)(AddressOf W.Form.ShowOptions, Sub(F)
                                                               F.txtRuleOf.Text = "twenty"
                                                               F.ValidateChildren()
                                                               ' The form is painted here, while the error is
                                                               ' listed and before Cancel closes it.
                                                               F.Refresh()
                                                               Shown = F.Errors.ErrorsCount
                                                               ' Cancel closes the dialog, so Drive does not pass
                                                               ' it on.
                                                               F.btnCancel.PerformClick()
                                                           End Sub)
        Assert.Equal(1, Shown)
        ' Labels and message boxes measure their text on the Graphics the error list measured with.
        Assert.True(W.Run(Function() TextRenderer.MeasureText("Still working", W.Form.Font).Width) > 0)
    End Sub

    <Fact>
    Public Sub ModifiersOnATraitWithAModifierRemoveItAndTheCostFollows()
        Dim T = W.Run(Function()
                          Dim L = Sys.CurChar.Library
                          ' The character's Items are keyed by "k" followed by the value
                          ' AddItemFromSystem returns.
                          Dim Added = Sys.CurChar.Items("k" & Sys.CurChar.AddItemFromSystem(L.Items(L.ItemPositionByNameAndExt("Tough Skin", TraitTypes.Advantages)).CollectionKey, ""))
                          ' First throws if the library has no modifier named "Extended".
                          Sys.CurChar.AddModFromSystem(L.Mods.Cast(Of GCAModifier).First(Function(m) m.Name = "Extended").SysCollectionKey, Added)
                          ' Calculate brings the points tag up to date with the modifier before
                          ' Before is read.
                          Added.Calculate()
                          Return Added
                      End Function)
        Dim S As New SortedTraitCollection, Before = Val(T.TagItem("points")), Removed As Double = 0
        S.Add(T)
        Drive(Of frmMods)(Sub() W.Form.EditMods(S),
                          Sub(F)
                              Dim L = F.tabItems.TabPages(0).Controls.OfType(Of usrClassicModLists).First
                              ' Points are read straight after the removal and before OK. This
                              ' shows that removing the modifier alone takes the cost from 6 to 5.
                              L.lstCharList.SelectedIndex = 0
                              L.btnRemove.PerformClick()
                              Removed = Val(T.TagItem("points"))
                              F.btnOK.PerformClick()
                          End Sub)
        Assert.Equal(6.0, Before)
        Assert.Equal(5.0, Removed)
    End Sub

    <Fact>
    Public Sub ReopenedCampaignLogShowsTheTotalOfItsEntries()
        Dim EntryDate As Object = Nothing, Totals = ""
        Drive(Of frmCampaignLog)(AddressOf W.Form.ShowCampaignLog,
                                 Sub(F)
                                     ' The user enters the new row and types the points.
                                     Dim R = F.gridLog.Rows(F.gridLog.NewRowIndex)
                                     ' Column 3 takes the points. Cell 0 is read after the edit
                                     ' for the date the new row received.
                                     F.gridLog.CurrentCell = R.Cells(3)
                                     F.gridLog.BeginEdit(True)
                                     F.gridLog.EditingControl.Text = "25"
                                     ' Marking the cell dirty lets EndEdit commit the typed "25"
                                     ' to the row.
                                     F.gridLog.NotifyCurrentCellDirty(True)
                                     F.gridLog.EndEdit()
                                     EntryDate = R.Cells(0).Value
                                     F.btnOK.PerformClick()
                                 End Sub)
        ' The reopened dialog is only read and not closed, so Drive hands it on to the previous
        ' handler.
        Drive(Of frmCampaignLog)(AddressOf W.Form.ShowCampaignLog, Sub(F) Totals = F.lblTotals.Text)
        Dim Logged = W.Run(Function() Sys.CurChar.Campaign.Log.Cast(Of LogEntry).Sum(Function(e) e.CharPoints))
        Assert.Equal(Now.ToShortDateString, EntryDate)
        ' The log can hold entries from earlier tests, so the check is for at least 25 and not
        ' exactly 25.
        Assert.True(Logged >= 25)
        ' With only this entry, the label would start "  Logged points: 25 ".
        Assert.StartsWith("  Logged points: " & Logged & " ", Totals)
    End Sub
End Class
