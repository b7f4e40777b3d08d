' Protection, Transforms, Resync and Lock Toolbars, each through frmMain's own
' handler on a new character of the shipped library; the dialogs they open are driven through the
' fixture's DialogAction the way a user would.
Imports GCA5
Imports GCA5Engine
Imports Xunit

''' <summary>
''' Each test starts from a reset main window and a new character made by the File New menu handler.
''' It adds library traits through frmMain.AddLibraryItemsToCharacter, then opens a dialog through a
''' menu or handler and answers it through the fixture's DialogAction hook. Drive and
''' TransformsJustAddedTakeTicks swap that hook in and restore the earlier one in a Finally, so the
''' next test gets the previous answer back. Calls that touch forms or the character go through
''' W.Run, which runs them on the window's thread; assertions check the values it hands back.
''' </summary>
<Collection("Main window")>
Public Class CharacterMenuTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        ' Reset runs before anything else, so every test starts from the fixture's cleared state.
        ' xUnit builds a new instance of this class for each test.
        W.Reset()
        ' Sys is read after Reset, so it is the system that Reset leaves.
        Sys = CType(W.Value("Sys"), GCASystem)
        ' A new character is made through the menu handler, so Add and the menus act on a fresh
        ' CurChar.
        W.Run(Sub() W.Form.menuFileNew.PerformClick())
    End Sub

    ''' <summary>Runs Show on the window's thread; the T it shows is handed to Act (from the fixture's
    ''' timer), then the fixture's default answer closes what is still open.</summary>
    Private Sub Drive(Of T As Form)(ByVal Show As Action, ByVal Act As Action(Of T))
        ' Before is the hook in force now. Errs marks how many errors the fixture had already
        ' logged, so only errors raised while this dialog is open can fail the test.
        Dim Failure As Exception = Nothing, Seen As Boolean, Before = W.DialogAction, Errs = W.Errors.Count
        W.DialogAction = Sub(F)
                             ' Only the first T shown is handed to Act. A later T, or a form of
                             ' any other type, passes straight on.
                             If TypeOf F Is T AndAlso Not Seen Then
                                 Seen = True
                                 Try
                                     Act(CType(F, T))
                                 Catch ex As Exception
                                     ' The failure is stored rather than thrown, because this
                                     ' lambda runs from the fixture's timer and not on the test's
                                     ' call stack. It is thrown after Show returns.
                                     Failure = ex
                                 End Try
                             End If
                             ' A form that Act left visible or modal goes to the earlier hook,
                             ' whose default answer closes it so Show can return. A form that Act
                             ' already closed is left alone.
                             If F.Visible OrElse F.Modal Then Before(F)
                         End Sub
        Try
            ' W.Run returns only after the dialog that Show opened is closed.
            W.Run(Show)
        Finally
            W.DialogAction = Before
        End Try
        ' Act's own exception is preferred. Otherwise the first error logged since Errs becomes
        ' the inner exception: with Errs = 2 and one new error, that is W.Errors(2).
        If Failure IsNot Nothing OrElse W.Errors.Count > Errs Then Throw New Exception(GetType(T).Name, If(Failure, W.Errors(Errs)))
        Assert.True(Seen, GetType(T).Name & " was not shown")
    End Sub

    ''' <summary>
    ''' Finds the library entry by name and type, with 0 as the last argument. It is added as a
    ''' one-item Collection through the main form's own add path.
    ''' </summary>
    Private Sub Add(ByVal Name As String, ByVal Type As TraitTypes)
        W.Run(Sub()
                  Dim L = Sys.CurChar.Library
                  W.Form.AddLibraryItemsToCharacter(New Collection From {L.Items(L.ItemPositionByNameAndExt(Name, Type, 0))})
              End Sub)
    End Sub

    <Fact>
    Public Sub ProtectionShowsTheArmourOnItsLocations()
        Add("Helmet", TraitTypes.Equipment)
        Add("Leather Jacket", TraitTypes.Equipment)
        ' Worn (Check All), each shows its DR in its location's box, laid out on the body image.
        Dim Shown As String = ""
        Drive(Of frmProtection)(Sub() W.Form.ShowProtection(),
                                Sub(F)
                                    ' Check All marks every item as worn, so both pieces count
                                    ' toward the DR of their locations.
                                    F.btnCheckAll.PerformClick()
                                    For Each Box In F.pnlDisplay.Controls.OfType(Of usrProtectionPart)()
                                        ' A box counts as shown only if it lies inside the panel's
                                        ' client area and has a non-zero size. Each such box
                                        ' appends "Name DR|".
                                        If F.pnlDisplay.ClientRectangle.Contains(Box.Bounds) AndAlso Box.Width > 0 AndAlso Box.Height > 0 Then Shown &= Box.MyName & " " & Box.BodyPart.DR & "|"
                                    Next
                                End Sub)
        ' The leading "|" lets the first entry in Shown match a "|Skull 3|" pattern too.
        Assert.Contains("|Skull 3|", "|" & Shown)
        Assert.Contains("|Torso 1|", "|" & Shown)
    End Sub

    <Fact>
    Public Sub TransformsJustAddedTakeTicks()
        Add("Night Vision", TraitTypes.Advantage)
        ' Names answers the New Transform prompts in order. Ticked records, for each new column,
        ' whether Space set its check.
        Dim Names As New Queue(Of String)({"Human form", "Wolf form"}), Ticked As New List(Of Boolean), Shown As Boolean
        Dim Before = W.DialogAction
        ' Each name asked for is typed and accepted; the dialog adds both, then a tick (Space) in
        ' each new column, then OK.
        W.DialogAction = Sub(F)
                             ' For any other form, TryCast gives Nothing, the null-conditional
                             ' leaves Grid as Nothing, and that branch is skipped.
                             Dim T = TryCast(F, frmTransform), Grid = T?.flexGrid
                             If Grid IsNot Nothing Then
                                 ' Seen again while the name is asked for: answered once.
                                 If Shown Then Exit Sub
                                 Shown = True
                                 ' Each Add click asks for a name; those prompts come back through
                                 ' this hook and take the Names branch below.
                                 T.btnAdd.PerformClick()
                                 T.btnAdd.PerformClick()
                                 For Each Name In {"Human form", "Wolf form"}
                                     ' Row 3 of the named column is selected. OnKeyDown is
                                     ' protected, so it is invoked through reflection to act as a
                                     ' Space key press on that cell.
                                     Grid.Select(3, Grid.Cols(Name).SafeIndex)
                                     Grid.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Grid, {New KeyEventArgs(Keys.Space)})
                                     Ticked.Add(Grid.GetCellCheck(3, Grid.Cols(Name).SafeIndex) = C1.Win.C1FlexGrid.CheckEnum.Checked)
                                 Next
                                 T.btnOK.PerformClick()
                             ElseIf Names.Count > 0 AndAlso F.Text = "New Transform" Then
                                 ' The prompt's first TextBox takes the next queued name, and the
                                 ' form's AcceptButton confirms it.
                                 F.Controls.OfType(Of TextBox)().First().Text = Names.Dequeue()
                                 CType(F.AcceptButton, Button).PerformClick()
                             Else
                                 ' Any other form goes to the earlier hook, which closes it.
                                 Before(F)
                             End If
                         End Sub
        Try
            W.Run(Sub() W.Form.menuViewTransform.PerformClick())
        Finally
            W.DialogAction = Before
        End Try
        Assert.Equal({True, True}, Ticked)
        ' Only transforms that hold exactly one item are named, so each new transform must hold
        ' the one trait ticked into it.
        Assert.Equal("Human form|Wolf form", W.Run(Function() String.Join("|", Sys.CurChar.Transforms.Cast(Of Transform).Where(Function(t) t.Items.Count = 1).Select(Function(t) t.Name))))
    End Sub

    <Fact>
    Public Sub ResyncUpdatesTraitsAndAddsNothing()
        Add("Night Vision", TraitTypes.Advantage)
        Dim Entry = W.Run(Function() Sys.CurChar.Library.Items(Sys.CurChar.Library.ItemPositionByNameAndExt("Night Vision", TraitTypes.Advantage, 0)))
        ' The library's page is kept so it can be put back afterwards. The character's item count
        ' is kept to prove that Resync adds nothing.
        Dim Page = W.Run(Function() Entry.TagItem("page")), Count = W.Run(Function() Sys.CurChar.Items.Count)
        ' The library entry's page is changed to B999. A resync that copies library data onto the
        ' character's trait then shows up as that page.
        W.Run(Sub() Entry.TagItem("page") = "B999")
        Try
            Drive(Of frmResync)(Sub() W.Form.menuCharacterResync.PerformClick(),
                                Sub(F)
                                    F.btnTraitsAll.PerformClick()
                                    F.btnOK.PerformClick()
                                End Sub)
        Finally
            ' The library entry's page is restored even when Drive throws, so later tests see the
            ' page it had.
            W.Run(Sub() Entry.TagItem("page") = Page)
        End Try
        Assert.Equal(Count, W.Run(Function() Sys.CurChar.Items.Count))
        Assert.Equal("B999", W.Run(Function() Sys.CurChar.Items.Cast(Of GCATrait).First(Function(t) t.Name = "Night Vision").TagItem("page")))
    End Sub

    <Fact>
    Public Sub LockToolbarsHidesAndShowsTheGrips()
        Dim Strips = {W.Form.FileToolStrip, W.Form.SecondaryToolStrip, W.Form.DisplayToolStrip}
        ' Grips gives text such as "False:Visible,Visible,Visible": the LockToolbars setting, then
        ' each strip's GripStyle in order.
        Dim Grips As Func(Of String) = Function() W.Run(Function() GCA5.UIConfig.LockToolbars & ":" & String.Join(",", Strips.Select(Function(t) t.GripStyle)))
        ' A resize lays the toolbar panel out again (under Mono the File strip then sits at 0, 0).
        W.Run(Sub() W.Form.Width += 100)
        Try
            Assert.Equal("False:Visible,Visible,Visible", Grips())
            ' Each click toggles the lock, so two clicks bring the toolbars back to where they
            ' started.
            W.Run(Sub() W.Form.menuToolsToolbarLock.PerformClick())
            Assert.Equal("True:Hidden,Hidden,Hidden", Grips())
            W.Run(Sub() W.Form.menuToolsToolbarLock.PerformClick())
            Assert.Equal("False:Visible,Visible,Visible", Grips())
        Finally
            ' The width is put back even if an assertion fails.
            W.Run(Sub() W.Form.Width -= 100)
        End Try
    End Sub
End Class
