' frmMain's dialogs, opened through its own handlers; each dialog is driven (through the
' fixture's DialogAction) the way a user would: fill it, click its button; no dialog stays open.
Imports GCA5
Imports GCA5Engine
Imports Xunit

''' <summary>
''' Each test resets the shared main window and reaches a dialog through the form's own handler.
''' Some handlers are reached by name through W.Call. Drive runs the dialog inside a temporary
''' DialogAction hook, and the test then checks the character, configuration or captured values
''' through W.Run. AddTrait puts a library trait straight onto the character through
''' AddItemFromSystem, not through the form. Tests that change shared state, such as book codes, the
''' update period or the plugin list, put it back in a Finally or by a second pass. Some tests build
''' controls on their own, away from the main form, and dispose of them or close them.
''' </summary>
<Collection("Main window")>
Public Class FormTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        ' Reset comes first, so each test sees the fixture's cleared state before Sys is read.
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    ''' <summary>Runs Show on the window's thread; the T it shows is driven by Act (as the fixture's
    ''' DialogAction, from its timer), then closed.</summary>
    Private Sub Drive(Of T As Form)(ByVal Show As Action, ByVal Act As Action(Of T))
        ' Before is the hook to restore. Errs counts the errors logged so far, so only errors
        ' raised during this dialog fail the test.
        Dim Failure As Exception = Nothing, Seen As Boolean, Before = W.DialogAction, Errs = W.Errors.Count
        W.DialogAction = Sub(F)
                             ' Every form of type T is handed to Act, including a T that shows
                             ' more than once.
                             If TypeOf F Is T Then
                                 Seen = True
                                 Try
                                     Act(CType(F, T))
                                 Catch ex As Exception
                                     ' The exception is kept and thrown after Show returns,
                                     ' because the hook runs from the fixture's timer.
                                     Failure = ex
                                 End Try
                             End If
                             ' A form still visible after Act goes to the earlier hook to be
                             ' closed. A form that Act already closed is skipped.
                             If F.Visible Then Before(F)
                         End Sub
        Try
            W.Run(Show)
        Finally
            W.DialogAction = Before
        End Try
        ' Act's exception is preferred. Otherwise the first error logged after Errs becomes the
        ' inner exception.
        If Failure IsNot Nothing OrElse W.Errors.Count > Errs Then Throw New Exception(GetType(T).Name, If(Failure, W.Errors(Errs)))
        Assert.True(Seen, GetType(T).Name & " was not shown")
    End Sub

    Private Function AddTrait(ByVal Name As String, ByVal Type As TraitTypes) As GCATrait
        Return W.Run(Function()
                         Dim L = Sys.CurChar.Library
                         ' The value AddItemFromSystem returns, prefixed with "k", is the key used
                         ' to look up the new trait in Items.
                         Return Sys.CurChar.Items("k" & Sys.CurChar.AddItemFromSystem(L.Items(L.ItemPositionByNameAndExt(Name, Type)).CollectionKey, ""))
                     End Function)
    End Function

    <Fact>
    Public Sub ModifiersAddedAndRemovedChangeTheTraitCost()
        Dim T = AddTrait("Sturdy", TraitTypes.Advantages), S As New SortedTraitCollection
        S.Add(T)
        ' Base is the trait's points before the dialog opens. Added and Removed are read while the
        ' dialog is still open.
        Dim Base = Val(T.TagItem("points")), Added As Double = 0, Removed As Double = 0
        Drive(Of frmMods)(Sub() W.Form.EditMods(S),
                          Sub(F)
                              Dim L = F.tabItems.TabPages(0).Controls.OfType(Of usrClassicModLists).First
                              ' Extended is selected in the system list by name. SelectedItem is
                              ' set to the GCAModifier object itself.
                              L.lstSysList.SelectedItem = L.lstSysList.Items.Cast(Of GCAModifier).First(Function(m) m.Name = "Extended")
                              L.btnAdd.PerformClick()
                              ' Points are read straight after Add, while the dialog is still
                              ' open, so the change must already be on the trait.
                              Added = Val(T.TagItem("points"))
                              ' Only one modifier is applied, so index 0 is Extended, and Remove
                              ' takes it off again.
                              L.lstCharList.SelectedIndex = 0
                              L.btnRemove.PerformClick()
                              Removed = Val(T.TagItem("points"))
                              F.btnOK.PerformClick()
                          End Sub)
        ' Extended must raise the cost. Removing it must give back exactly the Base points.
        Assert.True(Added > Base, Base & " -> " & Added)
        Assert.Equal(Base, Removed)
    End Sub

    <Fact>
    Public Sub TwoAppliedModifiersStaySelectedWhenIncremented()
        Dim T = AddTrait("Alertness", TraitTypes.Advantages), S As New SortedTraitCollection
        S.Add(T)
        Dim Selected = 0
        Drive(Of frmMods)(Sub() W.Form.EditMods(S),
                          Sub(F)
                              Dim L = F.tabItems.TabPages(0).Controls.OfType(Of usrClassicModLists).First
                              For Each N In {"Extended", "Reliable"}
                                  L.lstSysList.SelectedItem = L.lstSysList.Items.Cast(Of GCAModifier).First(Function(m) m.Name = N)
                                  L.btnAdd.PerformClick()
                              Next
                              ' Both applied modifiers are selected before Increment is clicked.
                              L.lstCharList.SetSelected(0, True) : L.lstCharList.SetSelected(1, True)
                              L.usrEditButtons.btnIncrement.PerformClick()
                              ' SelectedItems is counted after the increment. Both rows must still
                              ' be selected.
                              Selected = L.lstCharList.SelectedItems.Count
                              F.btnOK.PerformClick()
                          End Sub)
        Assert.Equal(2, Selected)
    End Sub

    <Fact>
    Public Sub AppliedModifierButtonActsOnTheRowItIsOnWhenAnotherRowWasPaintedLast()
        ' An Applied Modifiers list, as in the edit dialog: the last row is clicked, then the first (both
        ' repainted, the last row last), then the delete button at the start of the first row.
        Dim T = AddTrait("Alertness", TraitTypes.Advantages), Deleted = ""
        ' Three modifiers are applied to T in code, then shown in a standalone usrModifiersApplied
        ' on a new form.
        Dim L = W.Run(Function()
                          For Each N In {"Extended", "Noisy", "Reliable"}
                              Sys.CurChar.AddModFromSystem(Sys.CurChar.Library.Mods.Cast(Of GCAModifier).First(Function(m) m.Name = N).SysCollectionKey, T)
                          Next
                          Dim A As New usrModifiersApplied With {.Owner = T}
                          ' Deleted records the names of the modifiers passed to the Delete event.
                          AddHandler A.Delete, Sub(Mods, s) Deleted = String.Join(", ", Mods.Cast(Of GCAModifier).Select(Function(m) m.Name))
                          Dim F As New Form
                          F.Controls.Add(A)
                          ' The form is shown so the list box is laid out and paints its rows.
                          F.Show()
                          Return A.lstBox
                      End Function)
        Try
            ' The clicks go to row 2 (the last row), then row 0. The value -1 stands for the point
            ' (8, 8) at the start of the first row.
            For Each Row In {2, 0, -1}
                W.Run(Sub()
                          ' A row is clicked at mid-width, 8 pixels below its top.
                          Dim P = If(Row < 0, New Point(8, 8), New Point(L.Width \ 2, L.GetItemRectangle(Row).Top + 8))
                          For Each Name In {"OnMouseDown", "OnMouseUp"}
                              GetType(Control).GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(L, {New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0)})
                          Next
                          ' DoEvents processes the pending paint messages before the next click.
                          Application.DoEvents()
                      End Sub)
            Next
        Finally
            ' The standalone form is closed even if a click throws.
            W.Run(Sub() L.FindForm.Close())
        End Try
        ' Only the first row's modifier, Extended, may be deleted.
        Assert.Equal("Extended", Deleted)
    End Sub

    <Fact>
    Public Sub MoveBoxTakesACharacterWithoutMoveTraits()
        ' A character without Basic Lift, Dodge or a move trait has no row in the Encumbrance & Move
        ' box, whether it is the box's first character or follows one with rows; the loadout picker
        ' then spans the box below the title and the "No traits" line.
        Dim Pickers = W.Run(Function()
                                ' Both boxes are 300 pixels wide. Later first gets CurChar, so it
                                ' has rows before the character without move traits replaces it.
                                Dim First As New BoxMoveInfo With {.Width = 300}, Later As New BoxMoveInfo With {.Width = 300, .Character = Sys.CurChar}
                                ' A new character on an empty GCALibrary has no Basic Lift, no
                                ' Dodge and no move traits.
                                First.Character = New GCACharacter(Sys, New GCALibrary)
                                Later.Character = First.Character
                                ' Each box gives "Left-Right/Top>0". For example, 3-297 means 3
                                ' pixels in from each side of the 300-pixel box.
                                Dim Shown = {First, Later}.Select(Function(B) B.cmbLoadouts.Left & "-" & B.cmbLoadouts.Right & "/" & (B.cmbLoadouts.Top > 0)).ToList
                                ' The boxes are disposed because they belong to no form.
                                First.Dispose()
                                Later.Dispose()
                                Return Shown
                            End Function)
        Assert.Equal({"3-297/True", "3-297/True"}, Pickers)
    End Sub

    <Fact>
    Public Sub BookOffsetTypedInOptionsPDFsTakesWholeNumbersOnly()
        Dim Shown = "", Before = W.DialogAction
        ' Book code T is registered so the PDFs dialog lists a usrBookRef for it. The Finally
        ' removes it again.
        W.Run(Sub() GCA5Engine.modConstants.BookCodes.Add("T", New BookRef With {.Name = "Test Book", .Code = "T"}))
        ' Options → PDFs: the offset box of the book is typed into, as a user edits it.
        W.DialogAction = Sub(F)
                             ' The PDFs button opens frmPDFs, which then comes back through this
                             ' same hook.
                             If TypeOf F Is frmOptions Then CType(F, frmOptions).btnPDFs.PerformClick()
                             If TypeOf F Is frmPDFs Then
                                 Dim B = CType(F, frmPDFs).flowBooks.Controls.OfType(Of usrBookRef).First
                                 ' For each typed text, the test records what the box shows and
                                 ' the Offset that the text left on the book.
                                 For Each Typed In {"", "-", "-2", "99999999999"}
                                     B.txtOffset.Text = Typed
                                     Shown &= B.txtOffset.Text & "=" & B.Book.Offset & " "
                                 Next
                             End If
                             ' Every form, frmOptions and frmPDFs included, is then handed to the
                             ' earlier hook to be closed.
                             Before(F)
                         End Sub
        Try
            W.Run(Sub() W.Form.ShowOptions())
        Finally
            W.DialogAction = Before
            W.Run(Sub() GCA5Engine.modConstants.BookCodes.Remove("T"))
        End Try
        Assert.Empty(W.Errors)
        ' An empty box and a lone "-" give 0, and -2 is taken as typed. 99999999999 stays in the
        ' box, but the offset keeps the earlier -2.
        Assert.Equal("=0 -=0 -2=-2 99999999999=-2 ", Shown)
    End Sub

    <Fact>
    Public Sub CharacterDialogsEditWhatIsSavedAndReloadedWithTheCharacter()
        ' Each dialog is filled and confirmed with OK, and every value is checked again after the
        ' save and reload.
        Drive(Of frmCharTags)(Sub() W.Form.ShowCharacterTags(), Sub(F)
                                                                    F.gridTags.Rows.Add("mytag", "tag value")
                                                                    F.btnOK.PerformClick()
                                                                End Sub)
        Drive(Of frmCharMessages)(Sub() W.Form.ShowMessages(), Sub(F)
                                                                   F.gridMessages.Rows.Add("Hello", "A message")
                                                                   F.btnOK.PerformClick()
                                                               End Sub)
        Drive(Of frmAppearance)(Sub() W.Form.ShowAppearance(), Sub(F)
                                                                   F.txtHeight.Text = "6'2"""
                                                                   F.txtAppearance.Text = "Tall"
                                                                   F.btnOK.PerformClick()
                                                               End Sub)
        Drive(Of frmCampaignLog)(Sub() W.Form.ShowCampaignLog(), Sub(F)
                                                                     F.gridLog.Rows.Add("1/1/2026", "Day 1", "First session", 5, 100, "")
                                                                     F.btnOK.PerformClick()
                                                                 End Sub)
        Drive(Of frmCampaignSettings)(Sub() W.Form.ShowCampaignSettings(), Sub(F)
                                                                               F.txtName.Text = "Test Campaign"
                                                                               F.txtOtherPoints.Text = "7"
                                                                               F.btnOK.PerformClick()
                                                                           End Sub)
        Dim C = W.Run(Function() Sys.CurChar)
        ' Total points of 12 are the 5 points in the log row plus the 7 typed as other points.
        Assert.Equal(12.0, C.Campaign.TotalPoints)
        ' Saved and opened again (reading the file is long work: frmWorking shows meanwhile).
        Dim File = W.Folder & "dialogs.gca5", Working As Boolean
        W.Run(Sub()
                  C.FileName = File
                  W.Form.CharacterSave()
                  ' The Shown handler is added after saving, so only a frmWorking shown during the
                  ' reload sets Working.
                  AddHandler GCA5.My.MyProject.Forms.frmWorking.Shown, Sub() Working = True
              End Sub)
        W.Call("LoadCharacterFilesNEW", New Collection From {File}, False, False)
        Assert.True(Working)
        Dim R = W.Run(Function() Sys.CurChar)
        ' The reload must produce a new character object, not reuse the one in memory.
        Assert.NotSame(C, R)
        Assert.Equal("tag value", R.TagItem("mytag"))
        ' Messages is indexed from 1, so Messages(1) is the only message added.
        Assert.Equal("A message", CType(R.Messages(1), Message).Text)
        Assert.Equal("Tall", R.Appearance)
        Assert.Equal("6'2""", R.Height)
        ' Log(Log.Count) is the last log entry, the one added above.
        Assert.Equal("First session", CType(R.Campaign.Log(R.Campaign.Log.Count), LogEntry).Caption)
        Assert.Equal("Test Campaign", R.Campaign.Name)
        Assert.Equal(12.0, R.Campaign.TotalPoints)
    End Sub

    <Fact>
    Public Sub FindTraitsListsLibraryAndCharacterMatches()
        AddTrait("Night Vision", TraitTypes.Advantages)
        Dim Found As String() = Nothing
        Drive(Of frmSearch)(Sub() W.Form.ShowSearch(), Sub(F)
                                                           F.txtFind.Text = "night"
                                                           F.btnFind.PerformClick()
                                                           Found = F.lstResults.Items.Cast(Of String).ToArray
                                                       End Sub)
        ' The search lists the character's match before the library's, each prefixed with its
        ' source and the "AD:" type.
        Assert.Equal({"Character: AD:Night Vision", "Library: AD:Night Vision"}, Found)
    End Sub

    <Fact>
    Public Sub RecycleBinRestoresADeletedTrait()
        Dim T = AddTrait("Alertness", TraitTypes.Advantages)
        ' Has treats a position above 0 as "the character holds Alertness".
        Dim Has = Function() W.Run(Function() Sys.CurChar.ItemPositionByNameAndExt("Alertness", TraitTypes.Advantages) > 0)
        ' The trait is removed in code, so the recycle bin has an entry to restore.
        W.Run(Sub() Sys.CurChar.RemoveItem(T.CollectionKey))
        Assert.False(Has())
        Drive(Of frmRecycleBin)(Sub() W.Form.Undelete(), Sub(F)
                                                              ' The last entry in the list is checked and then
                                                              ' restored.
                                                              F.lstDeleted.SetItemChecked(F.lstDeleted.Items.Count - 1, True)
                                                              F.btnRestore.PerformClick()
                                                          End Sub)
        Assert.True(Has())
    End Sub

    <Fact>
    Public Sub PluginsAreListedAndDisabled()
        ' Count reads the size of a Collection that the fixture exposes by that name.
        Dim Count = Function(Name As String) CType(W.Value(Name), Collection).Count
        Dim Enabled = Count("Plugins"), Listed = 0
        ' At least one plugin must be enabled, or there would be nothing to untick.
        Assert.True(Enabled > 0)
        Drive(Of frmPlugins)(Sub() W.Call("ShowPlugins"), Sub(F)
                                                               Listed = F.lstPlugins.Items.Count
                                                               ' Unticking the first plugin and clicking OK must
                                                               ' move exactly one plugin into DisabledPlugins.
                                                               F.lstPlugins.SetItemChecked(0, False)
                                                               F.btnOK.PerformClick()
                                                           End Sub)
        Assert.Equal(Enabled, Listed)
        Assert.Equal(Enabled - 1, Count("Plugins"))
        Assert.Equal(1, Count("DisabledPlugins"))
        Drive(Of frmPlugins)(Sub() W.Call("ShowPlugins"), Sub(F)
                                                               ' The last row is ticked again, so every plugin is
                                                               ' enabled once more for later tests.
                                                               F.lstPlugins.SetItemChecked(F.lstPlugins.Items.Count - 1, True)
                                                               F.btnOK.PerformClick()
                                                           End Sub)
        Assert.Equal(Enabled, Count("Plugins"))
    End Sub

    <Fact>
    Public Sub OptionsSaveWithTheUpdatePeriodCleared()
        ' The period is kept so the Finally can restore the shared configuration.
        Dim Config = CType(W.Value("EngineConfig"), ConfigEngine), Period = Config.CheckForUpdatesPeriod
        Try
            ' An empty period is 0, "never check".
            Drive(Of frmOptions)(AddressOf W.Form.ShowOptions, Sub(F)
                                                                   F.txtCheckForUpdatesPeriod.Text = ""
                                                                   F.btnOK.PerformClick()
                                                               End Sub)
            ' The cleared box must be saved as 0, not rejected.
            Assert.Equal(0, Config.CheckForUpdatesPeriod)
        Finally
            ' The period is restored even if the drive or the assertion fails.
            Config.CheckForUpdatesPeriod = Period
        End Try
    End Sub

    <Fact>
    Public Sub NotesBoldOnTextOfTwoFonts()
        ' Text in two fonts has no one SelectionFont: Bold leaves it as it is.
        Drive(Of frmNotes)(AddressOf W.Form.ShowDescription, Sub(F)
                                                                 F.rtfDescription.Text = "plain bold"
                                                                 F.rtfDescription.Select(6, 4)
                                                                 ' Only "bold" (characters 6 to 9) gets the bold
                                                                 ' font, so the text holds two fonts.
                                                                 F.rtfDescription.SelectionFont = New Font(F.rtfDescription.Font, FontStyle.Bold)
                                                                 ' Selecting all 10 characters spans both fonts
                                                                 ' before Bold is clicked. An error raised here is
                                                                 ' caught by Drive.
                                                                 F.rtfDescription.Select(0, 10)
                                                                 F.toolbitBold.PerformClick()
                                                                 F.btnCancel.PerformClick()
                                                             End Sub)
    End Sub

    <Fact>
    Public Sub RandomizedTemplateMakesCharacters()
        Dim Pick = Sub(F As frmRandomChar)
                       F.lstTemplates.SelectedIndex = F.lstTemplates.FindStringExact("Random Scout")
                       ' When the count box is visible, it is set to 2.
                       If F.numCount.Visible Then F.numCount.Value = 2
                       F.btnOK.PerformClick()
                   End Sub
        ' Random holds when the character has Alertness and exactly one of the three skills.
        Dim Random = Function(C As GCACharacter) C.ItemPositionByNameAndExt("Alertness", TraitTypes.Advantages) > 0 AndAlso
            {"Bow", "Survival", "Climbing"}.Count(Function(s) C.ItemPositionByNameAndExt(s, TraitTypes.Skills) > 0) = 1
        Dim Chars = W.Run(Function() Sys.Characters.Count)
        ' With True, the handler makes new characters, and the test expects two of them.
        Drive(Of frmRandomChar)(Sub() W.Call("RandomCharacter", True), Pick)
        Assert.Equal(Chars + 2, W.Run(Function() Sys.Characters.Count))
        ' The characters at Chars and Chars + 1 must both pass Random.
        Assert.True(W.Run(Function() Random(Sys.Characters(Chars)) AndAlso Random(Sys.Characters(Chars + 1))))
        ' Applied to the current character: the template's #choicelist picks one skill at random, with no dialog.
        W.Run(Function() W.Form.CharacterNew(Sys.CurChar.Library.LibraryFile))
        Drive(Of frmRandomChar)(Sub() W.Call("RandomCharacter", False), Pick)
        ' The count is Chars + 3: the two made earlier plus the one from CharacterNew. Applying
        ' the template must add no further character.
        Assert.Equal(Chars + 3, W.Run(Function() Sys.Characters.Count))
        Assert.True(W.Run(Function() Random(Sys.CurChar)))
    End Sub

    <Fact>
    Public Sub RandomChoiceByCostPicksUntilTheCostIsMet()
        ' At least one pick and at least 10 points, from items of 5 points each.
        Dim Items As New Collection
        For Each Name In {"A", "B", "C", "D"}
            Items.Add(New ChooseListItem With {.Name = Name, .DisplayName = Name, .Cost = 5})
        Next
        ' SelectByNumberOrByCost 2, with MinCost 10 and MinNumber 1, runs random picks. At 5
        ' points each, at least two items must be chosen.
        Dim O As New DialogOptions_Choose With {.DoRandom = True, .SelectByNumberOrByCost = 2, .MinNumber = 1, .MinCost = 10, .ListItems = Items}
        ' DoRandom is True, so the choices are made without a dialog and marked through each
        ' item's Selected.
        W.Run(Sub() W.Form.Dialog_MultiChoice(Sys.CurChar, O))
        Assert.True(Items.Cast(Of ChooseListItem).Where(Function(i) i.Selected).Sum(Function(i) i.Cost) >= 10)
    End Sub

    <Fact>
    Public Sub ChoiceDoubleClickedIsChosen()
        ' A double-click is a Click, then a DoubleClick.
        Drive(Of frmChooseMulti)(Sub() AddTrait("Random Scout", TraitTypes.Templates),
                                 Sub(F)
                                     ' Index 1 is selected before the clicks, so the double-click
                                     ' lands on that choice.
                                     F.lstChoicesNew.lstBox.SelectedIndex = 1
                                     For Each Name In {"OnClick", "OnDoubleClick"}
                                         ' OnClick and OnDoubleClick are protected, so they are
                                         ' invoked through reflection in the order a real
                                         ' double-click raises them.
                                         GetType(Control).GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(F.lstChoicesNew.lstBox, {EventArgs.Empty})
                                     Next
                                     F.btnOK.PerformClick()
                                 End Sub)
        ' Survival must be added to the character as the chosen skill.
        Assert.True(W.Run(Function() Sys.CurChar.ItemPositionByNameAndExt("Survival", TraitTypes.Skills) > 0))
    End Sub

    <Fact>
    Public Sub LibraryNotFoundAsksForAnotherLibrary()
        Dim Needed As New LibraryNeededOptions With {.Message = "Not found", .OptionsFlag = 6}
        Drive(Of frmCharLibNotFound)(Sub() W.Form.Library_MismatchedLibrary(Needed), Sub(F)
                                                                                     ' For this Needed, the options panel must hold two
                                                                                     ' controls.
                                                                                     Assert.Equal(2, F.pnlOptions.Controls.Count)
                                                                                     F.btnOK.PerformClick()
                                                                                 End Sub)
        Assert.False(Needed.Canceled)
        ' OK with the shown default must leave the request not canceled, with choice 2 as the
        ' result.
        Assert.Equal(2, Needed.ResultChosen)
    End Sub

    <Fact>
    Public Sub OlderTextCharacterFileOpensOnTheLibraryChosen()
        Dim File = W.Folder & "old.gca4"
        ' A plain text file that holds a name line and a Description section.
        IO.File.WriteAllLines(File, {"Name=Old Hero", "[Description]", "From the old days."})
        ' The library dialog that the load raises is confirmed with OK.
        Drive(Of frmCharLibNotFound)(Sub() W.Call("LoadCharacterFilesNEW", New Collection From {File}, False, False), Sub(F) F.btnOK.PerformClick())
        Assert.Equal("Old Hero|From the old days.", W.Run(Function() Sys.CurChar.Name & "|" & Sys.CurChar.Description))
    End Sub

    <Fact>
    Public Sub ProtectionKeepsHitTableDescriptionAndResizesPartsFromTheBorder()
        Dim Before As Size, After As Size
        Drive(Of frmProtection)(AddressOf W.Form.ShowProtection,
                                Sub(F)
                                    F.txtHitTableDescription.Text = "Mostly human."
                                    ' ValidateChildren commits the description typed before the
                                    ' other steps.
                                    F.ValidateChildren()
                                    Dim P = F.pnlDisplay.Controls.OfType(Of usrProtectionPart).First
                                    Dim Mouse = Sub(Name As String, B As MouseButtons, X As Integer)
                                                    ' X is used for both coordinates, so every event
                                                    ' falls on the diagonal through the part's corner.
                                                    GetType(Control).GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(P, {New MouseEventArgs(B, 1, X, X, 0)})
                                                End Sub
                                    Before = P.Size
                                    ' A move to (1, 1) with no button comes first, on the part's
                                    ' border, before the press there.
                                    Mouse("OnMouseMove", MouseButtons.None, 1)
                                    Mouse("OnMouseDown", MouseButtons.Left, 1)
                                    ' The drag outward to (-20, -20) is sent twice, then released
                                    ' there.
                                    Mouse("OnMouseMove", MouseButtons.Left, -20)
                                    Mouse("OnMouseMove", MouseButtons.Left, -20)
                                    Mouse("OnMouseUp", MouseButtons.Left, -20)
                                    After = P.Size
                                    F.btnOK.PerformClick()
                                End Sub)
        Assert.Equal("Mostly human.", W.Run(Function() Sys.CurChar.DefaultHitTable.Description))
        ' Both the width and the height must grow from the drag.
        Assert.True(After.Width > Before.Width AndAlso After.Height > Before.Height, Before.ToString & After.ToString)
    End Sub

    <Fact>
    Public Sub PartyLogPostsOnlyValidPointsAndWarnsOfAChangeAfterPosting()
        ' Typed into a box and left, as a user does.
        Dim Leave = Sub(B As TextBox, Text As String)
                        B.Text = Text
                        ' Modified is set to True and OnValidated is raised through reflection, as
                        ' when a user leaves an edited box.
                        B.Modified = True
                        GetType(Control).GetMethod("OnValidated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(B, {EventArgs.Empty})
                    End Sub
        ' Shown is the number of dialogs already recorded, so only later messages are searched.
        Dim CanPost = True, Shown = W.Run(Function() W.Dialogs.Count)
        ' The "Not Saved" question on closing is answered Yes: close anyway.
        W.DialogAction = Sub(F) F.DialogResult = DialogResult.Yes
        Drive(Of frmPartyLog)(AddressOf W.Form.ShowPartyLog,
                              Sub(F)
                                  ' Points of "x" are not a number, so Add must be disabled even
                                  ' with a valid money value.
                                  Leave(F.txtPoints, "x")
                                  Leave(F.txtMoney, "0")
                                  CanPost = F.btnAdd.Enabled
                                  Leave(F.txtPoints, "0")
                                  ' Points of 0 are valid, and this entry is posted.
                                  F.btnAdd.PerformClick()
                                  ' Points are changed after posting. OK must then warn that the
                                  ' change is not saved.
                                  Leave(F.txtPoints, "2")
                                  F.btnOK.PerformClick()
                              End Sub)
        ' The hook is set to answer Cancel after the drive.
        W.DialogAction = Sub(F) F.DialogResult = DialogResult.Cancel
        Assert.False(CanPost)
        ' "Not Saved" must be among the dialog texts recorded since Shown.
        Assert.Contains("Not Saved", W.Run(Function() W.Dialogs.Skip(Shown).ToList))
    End Sub

    <Fact>
    Public Sub DeletedTransformGivesItsTraitsBackToTheUnassignedOne()
        W.Run(Sub() W.Form.CharacterNew())
        Dim T = AddTrait("Alertness", TraitTypes.Advantages), Before = "", After = ""
        ' Alertness is put into a Beast transform, so it is no longer counted as unassigned.
        W.Run(Sub() Sys.CurChar.Transforms.CreateTransform("Beast").AddItem(T))
        ' "Delete Transform" is answered Yes.
        W.DialogAction = Sub(F) F.DialogResult = DialogResult.Yes
        Drive(Of frmTransform)(AddressOf W.Form.ShowTransforms,
                               Sub(F)
                                   ' The unassigned column's header: "Points: " and the total of the traits in no transform.
                                   Dim Unassigned = Function() F.flexGrid(2, F.flexGrid.Cols(AllUnassignedItemsText).SafeIndex)
                                   Before = Unassigned()
                                   ' The Beast column is made current, so Delete acts on that
                                   ' transform.
                                   F.flexGrid.Col = F.flexGrid.Cols("Beast").SafeIndex
                                   F.btnDelete.PerformClick()
                                   After = Unassigned()
                                   F.btnCancel.PerformClick()
                               End Sub)
        W.DialogAction = Sub(F) F.DialogResult = DialogResult.Cancel
        ' Substring(8) skips "Points: ", which is 8 characters. For example, "Points: 10" plus a
        ' 4-point trait must become "Points: 14".
        Assert.Equal("Points: " & (Val(Before.Substring(8)) + T.Points), After)
    End Sub

    <Fact>
    Public Sub CreditsShowTheProgramsCredits()
        Dim Text = ""
        Drive(Of frmCredits)(Sub() W.Form.menuHelpCredits.PerformClick(), Sub(F)
                                                                          Text = F.txtCredits.Text
                                                                          F.btnClose.PerformClick()
                                                                      End Sub)
        ' The dialog must show the program's credits resource text unchanged.
        Assert.Equal(GCA5.My.Resources.Resources.gca5_credits, Text)
    End Sub
    <Fact>
    Public Sub SheetOptionsShowImageCaptionHeaderAndTrueFalse()
        W.Run(Sub()
                  Dim M As New SheetOptionsManager("Test")
                  ' The [image=...] part is taken out of the caption text, and the image file need
                  ' not exist.
                  M.AddOption(New SheetOption("Pic", OptionType.Caption, "[image=nofile.png]A caption"))
                  M.AddOption(New SheetOption("Head", OptionType.Header, "A header"))
                  Dim Flag As New SheetOption("Flag", OptionType.TrueFalseBox, True, "Show it?")
                  M.AddOption(Flag)
                  Dim P As New usrSheetOptionsPanel With {.SheetOptions = M}
                  Dim Ctls = P.pnlOptions.Controls.Cast(Of Control).ToList
                  Assert.Equal("A caption", Ctls.OfType(Of usrSheetOptionImageCaption).Single.lblCaption.Text)
                  Assert.Equal("A header", Ctls.OfType(Of usrSheetOptionHeader).Single.lblHeader.Text)
                  Dim TF = Ctls.OfType(Of usrSheetOptionTrueFalse).Single
                  Dim Changed As SheetOption = Nothing
                  AddHandler P.OptionValueChanged, Sub(o) Changed = o
                  Assert.True(TF.radYes.Checked)
                  ' Ticking No must raise OptionValueChanged with this option and set its Value to
                  ' False.
                  TF.radNo.Checked = True
                  Assert.Same(Flag, Changed)
                  Assert.Equal(False, Flag.Value)
                  P.Dispose()
              End Sub)
    End Sub
    <Fact>
    Public Sub SheetOptionsShowAStoredOrderThatHasABlankEntry()
        W.Run(Sub()
                  Dim M As New SheetOptionsManager("Test"), O As New SheetOption("Order", OptionType.ListSelectedOrdered, {"A", "B"}, "", "Order")
                  ' As a stored "A||B" is read back.
                  O.SetListValueFromString("A||B")
                  M.AddOption(O)
                  Dim P As New usrSheetOptionsPanel With {.SheetOptions = M}
                  Assert.Equal(2, P.pnlOptions.Controls.OfType(Of usrSheetOptionListSelectedOrdered).Single.lstUser.Items.Count)
                  P.Dispose()
              End Sub)
    End Sub
    <Fact>
    Public Sub PartyCardsShowTheirDefaultBlocks()
        Dim F = W.Form
        ' Blocks returns every control below c, at any depth, each before its own children.
        Dim Blocks As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Blocks(x)))
        W.Run(Sub() F.toolbitConsoleMode.PerformClick())
        Dim Found = W.Run(Function() Blocks(F.partyDisplay).OfType(Of PartyConsoleHistoryBlock).ToList)
        ' Every history block must have its data and show its list.
        Dim Shown = W.Run(Function() Found.All(Function(b) b.ConsoleBlockData IsNot Nothing AndAlso b.lstBox.Visible))
        ' The default card's attributes and adjustments blocks are built too.
        Dim Others = W.Run(Function() Blocks(F.partyDisplay).Where(Function(b) TypeOf b Is PartyConsoleAttributesBlock OrElse TypeOf b Is PartyConsoleAdjustmentsBlock).Count)
        ' Damage applied in a card's adjustments block is its attributes block's current HP.
        Dim HP = W.Run(Function()
                           ' Card is the data of the first adjustments block. The attributes block
                           ' with the same data is found below.
                           Dim Adj = Blocks(F.partyDisplay).OfType(Of PartyConsoleAdjustmentsBlock).First, Card = Adj.ConsoleBlockData
                           Adj.txtApplyDamage.Text = "3"
                           ' Applying 3 damage must show at once in the attributes block's HP
                           ' label.
                           Adj.btnApply.PerformClick()
                           Dim Text = Blocks(F.partyDisplay).OfType(Of PartyConsoleAttributesBlock).First(Function(b) b.ConsoleBlockData Is Card).lblHP.Text
                           Card.ResetAdjustments()
                           ' The adjustments are reset and saved back, so the character leaves
                           ' this test as it entered.
                           Card.SaveDataIntoCharacter()
                           ' The label must read "Base / Base - 3". For example, 10 Hit Points
                           ' show as "10 / 7".
                           Dim Base = Card.Character.ItemByNameAndExt("Hit Points", 1).Score
                           Return {Base & " / " & (Base - 3), Text}
                       End Function)
        ' Compact mode leaves the console before the counts are compared.
        W.Run(Sub() F.toolbitCompactMode.PerformClick())
        Assert.Equal(W.Run(Function() Sys.Characters.Count), Found.Count)
        ' There is one history block per character, and each card has one attributes block and one
        ' adjustments block, so twice as many.
        Assert.Equal(2 * Found.Count, Others)
        Assert.True(Shown)
        Assert.Equal(HP(0), HP(1))
        ' Zoomed while hidden and back, each card fits its blocks at the size it had.
        Dim Sizes = Function() W.Run(Function() String.Join(" ", F.partyDisplay.flowConsole.Controls.Cast(Of Control).Select(Function(c) c.Size.ToString)))
        Dim Before = Sizes()
        ' The form is zoomed to the largest size and back while the console is hidden, and every
        ' card size must come back unchanged.
        W.Run(Sub() F.ZoomFormLargest())
        W.Run(Sub() F.ZoomFormNormal())
        Assert.Equal(Before, Sizes())
    End Sub
    <Fact>
    Public Sub DuplicateCardKeepsHistoryWhenClearHistoryIsUnticked()
        Dim F = W.Form, Cards = Function() F.partyDisplay.flowConsole.Controls.OfType(Of PartyConsoleCharacterBlock)
        W.Run(Sub() F.toolbitConsoleMode.PerformClick())
        Dim Card = W.Run(Function() Cards().First.ConsoleBlockData)
        ' A -2 adjustment gives the card a history for the copy to keep.
        W.Run(Sub() Card.ApplyAdjustment(New GMConsoleAdjustment With {.HPminus = -2}))
        Drive(Of frmDuplicatePartyCard)(Sub() Cards().First.DuplicateThisCardToolStripMenuItem.PerformClick(),
                                        Sub(D)
                                            ' Clear History is unticked, so the duplicate must
                                            ' take over the card's adjustments.
                                            D.chkClearHistory.Checked = False
                                            D.btnOK.PerformClick()
                                        End Sub)
        Dim Copy = W.Run(Function() Cards().Single(Function(c) c.ConsoleBlockData.IsDuplicate).ConsoleBlockData)
        W.Run(Sub()
                  ' The copy is removed and the original is reset, so later tests see the console
                  ' as before.
                  CType(W.Value("MyConsoleManager"), GMConsoleManager).RemoveCard(Copy)
                  Card.ResetAdjustments()
              End Sub)
        ' The copy's history must hold exactly the one -2 adjustment.
        Assert.Equal({-2}, Copy.Adjustments.Cast(Of GMConsoleAdjustment).Select(Function(a) a.HPminus))
    End Sub
End Class
