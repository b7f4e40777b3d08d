' The trait edit dialog (frmEditItemsSimple) as frmMain.EditItems opens it for a trait of the shipped
' library; each test drives it (through the fixture's DialogAction) as a user would: type into a
' box and leave it, then OK or Cancel.
Imports GCA5
Imports GCA5Engine
Imports Xunit

''' <summary>
''' Each test adds a library trait through frmMain.AddLibraryItemsToCharacter. Edit then opens
''' frmMain.EditItems on that trait while a temporary DialogAction hook runs Act on the first tab's
''' usrSimpleEditArea and clicks OK or Cancel. The trait is returned, and its state is checked
''' through W.Run. Some tests wrap Edit in a further hook of their own for the forms the edit area
''' opens, such as the advanced editor or the quick pick. Each such hook restores the earlier one in
''' a Finally. Type reproduces typing into a box and leaving it: it sets Text, then raises
''' Validating through reflection.
''' </summary>
<Collection("Main window")>
Public Class EditDialogTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        ' Reset comes first, so each test sees the fixture's cleared state before Sys is read.
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    ''' <summary>Adds the library trait to the character, opens the edit dialog on it through
    ''' frmMain.EditItems, runs Act on its edit area, then clicks OK or Cancel.</summary>
    Private Function Edit(ByVal Name As String, ByVal Type As TraitTypes, ByVal Act As Action(Of usrSimpleEditArea), ByVal OK As Boolean) As GCATrait
        Dim T = W.Run(Function()
                          Dim L = Sys.CurChar.Library
                          ' (1) takes the first element of the returned Collection, since VB
                          ' Collections start at index 1. That element is the trait just added.
                          Return CType(W.Form.AddLibraryItemsToCharacter(New Collection From {L.Items(L.ItemPositionByNameAndExt(Name, Type, 0))})(1), GCATrait)
                      End Function)
        Dim Failure As Exception = Nothing, Seen As Boolean, Before = W.DialogAction
        W.DialogAction = Sub(F)
                             Dim D = TryCast(F, frmEditItemsSimple)
                             ' Forms other than the edit dialog, such as message boxes, go to the
                             ' earlier hook.
                             If D Is Nothing Then Before(F) : Exit Sub
                             Seen = True
                             Try
                                 ' The edit area is the first usrSimpleEditArea on the first tab
                                 ' page. Act gets it with the dialog already shown.
                                 Act(D.tabsItems.TabPages(0).Controls.OfType(Of usrSimpleEditArea).First)
                             Catch ex As Exception
                                 ' The exception is kept and thrown after EditItems returns,
                                 ' because this hook runs from the fixture's timer.
                                 Failure = ex
                             End Try
                             ' OK or Cancel is clicked even when Act failed, so the modal dialog
                             ' closes and EditItems can return.
                             If OK Then D.btnOK.PerformClick() Else D.btnCancel.PerformClick()
                         End Sub
        Try
            ' EditItems receives a one-item SortedTraitCollection, the same way the main form
            ' hands it the selected traits.
            W.Run(Sub() W.Form.EditItems(New SortedTraitCollection From {T}))
        Finally
            W.DialogAction = Before
        End Try
        If Failure IsNot Nothing Then Throw New Exception("edit dialog", Failure)
        Assert.True(Seen, "the edit dialog was not shown")
        Return T
    End Function

    ''' <summary>Types the text into the box and leaves it (its Validating runs).</summary>
    Private Shared Sub Type(ByVal Box As TextBox, ByVal Text As String)
        Box.Text = Text
        ' OnValidating is protected on Control, so it is reached by reflection. The new
        ' CancelEventArgs starts with Cancel False.
        GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Box, {New ComponentModel.CancelEventArgs})
    End Sub

    <Fact>
    Public Sub LevelChangedInTheDialogIsKeptOnOK()
        Dim Shown = ""
        Dim T = Edit("Alertness", TraitTypes.Advantages, Sub(A)
                                                              Type(A.txtLevel, "2")
                                                              Shown = A.txtLevel.Text & "/" & A.txtPoints.Text
                                                          End Sub, True)
        ' The points box must already read 10 after level 2 is typed, before OK is clicked.
        Assert.Equal("2/10", Shown)
        ' The same level and points must be on the trait after OK.
        Assert.Equal("2/10", W.Run(Function() T.Level & "/" & T.Points))
    End Sub

    <Fact>
    Public Sub AdvancedEditorCopiesNoRowAndPastesAPartialCopyWithoutError()
        ' Pasted starts True, so Assert.False fails if the advanced editor is never reached.
        Dim Pasted = True, Before = W.DialogAction
        ' Advanced...: with no row selected, Copy Tags; then Paste Tags of a copy cut short.
        W.DialogAction = Sub(F)
                             If TypeOf F Is frmEditItemsAdvanced Then
                                 Dim G = CType(F, frmEditItemsAdvanced).tabItems.TabPages(0).Controls.OfType(Of usrAdvancedEditGrid).First
                                 ' Every row is deselected first, so Copy Tags runs with no row
                                 ' selected.
                                 G.flexgrid.Rows.Selected.ForEach(Sub(r) r.Selected = False)
                                 G.mnuCopyTags.PerformClick()
                                 ' The clipboard holds tag XML that stops after an opening tagname
                                 ' element.
                                 Clipboard.SetText("<tags><extended><extendedtag><tagname>x")
                                 G.mnuPasteTags.PerformClick()
                                 ' Pasted is True only if the cut-short copy produced a changed
                                 ' tag named x.
                                 Pasted = G.ChangedTags.ContainsKey("x")
                             End If
                             ' Every form, including the advanced editor after its steps, then
                             ' goes to the earlier hook to be closed.
                             Before(F)
                         End Sub
        Try
            ' The edit dialog is then cancelled, so the trait itself is not kept changed.
            Edit("Alertness", TraitTypes.Advantages, Sub(A) CType(A.FindForm, frmEditItemsSimple).btnAdvanced.PerformClick(), False)
        Finally
            W.DialogAction = Before
        End Try
        ' Nothing may have been logged as an error by either the copy or the paste.
        Assert.Empty(W.Errors)
        Assert.False(Pasted)
    End Sub

    <Fact>
    Public Sub ChosenTargetStaysChosenWhenTheTargetPickIsConfirmed()
        ' The knife is given a tech level, so the pick list shows it as "Hunting Knife/TL..".
        Dim Knife = W.Run(Function()
                              Dim L = Sys.CurChar.Library
                              ' FullNamePrefixed is the name form that chosentargets holds, and
                              ' what the assertion compares.
                              Return CType(W.Form.AddLibraryItemsToCharacter(New Collection From {L.Items(L.ItemPositionByNameAndExt("Hunting Knife", TraitTypes.Equipment, 0))})(1), GCATrait).FullNamePrefixed
                          End Function)
        Dim Before = W.DialogAction
        W.DialogAction = Sub(F)
                             ' The quick pick is confirmed with OK and no change. Every other form
                             ' goes to the earlier hook.
                             If TypeOf F Is frmQuickPick Then CType(F, frmQuickPick).btnOK.PerformClick() Else Before(F)
                         End Sub
        Try
            Dim T = Edit("Alertness", TraitTypes.Advantages, Sub(A)
                                                                  A.EditItem.TagItem("gives") = "+1 to %chosentargets%"
                                                                  A.EditItem.TagItem("chosentargets") = Knife
                                                                  ' BuildDisplay rebuilds the area from the changed
                                                                  ' tags before the Targets button is clicked.
                                                                  A.BuildDisplay()
                                                                  A.btnTargets.PerformClick()
                                                              End Sub, True)
            ' The name set before the pick must still be there after the pick is confirmed and the
            ' edit dialog gets OK.
            Assert.Equal(Knife, W.Run(Function() T.TagItem("chosentargets")))
        Finally
            W.DialogAction = Before
        End Try
    End Sub

    <Fact>
    Public Sub CancelLeavesTheTraitAsItWas()
        ' State joins level, points, count, cost and weight into one string, so one comparison
        ' covers all five values.
        Dim State = Function(T As GCATrait) T.Level & "/" & T.Points & "/" & T.TagItem("count") & "/" & T.TagItem("cost") & "/" & T.TagItem("weight")
        Dim Before = ""
        ' Before is captured inside the open dialog, just before Cancel is clicked.
        Dim Bow = Edit("Short Bow", TraitTypes.Equipment, Sub(A) Before = State(A.EditItem), False)
        Assert.Equal(Before, W.Run(Function() State(Bow)))
    End Sub

    <Fact>
    Public Sub EquipmentCountTypedMultipliesCostAndWeightAndIsSaved()
        Dim Shown = ""
        Dim Knife = Edit("Hunting Knife", TraitTypes.Equipment, Sub(A)
                                                                    Shown = A.txtCount.Text & "/" & A.txtCost.Text & "/" & A.txtWeight.Text
                                                                    Type(A.txtCount, "3")
                                                                End Sub, True)
        ' The library values as first shown: count 1, cost 40, weight 1.
        Assert.Equal("1/40/1", Shown)
        ' Count 3 multiplies each value: 3 × 40 = 120 cost and 3 × 1 = 3 weight.
        Assert.Equal("120/3", W.Run(Function() Knife.TagItem("cost") & "/" & Knife.TagItem("weight")))
        Dim File = W.Folder & "knife.gca5"
        W.Run(Sub()
                  Sys.CurChar.FileName = File
                  W.Form.CharacterSave()
              End Sub)
        ' The character is loaded again from the saved file, so the values are read back from disk
        ' rather than left in memory.
        W.Call("LoadCharacterFilesNEW", New Collection From {File}, False, False)
        Assert.Equal("3/120/3", W.Run(Function()
                                          Dim C = Sys.CurChar
                                          Dim K = C.Items(C.ItemPositionByNameAndExt("Hunting Knife", TraitTypes.Equipment, 0))
                                          ' Val turns the stored count text into a number, so "3"
                                          ' and "3.0" both print as 3.
                                          Return Val(K.TagItem("count")) & "/" & K.TagItem("cost") & "/" & K.TagItem("weight")
                                      End Function))
    End Sub

    <Fact>
    Public Sub UsesBoxReleasedOnIsNotClickedWhenPressedBesideTheBoxes()
        ' A click on the first box checks it; a press beside the boxes released on that box is no click.
        Dim Mouse = Sub(L As Label, Name As String, P As Point) GetType(Control).GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(L, {New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0)})
        Dim Bow = Edit("Short Bow", TraitTypes.Equipment, Sub(A)
                                                              ' Mode 1 gets 3 uses. RefreshDisplay builds the uses
                                                              ' block whose single MiserCheckBlock holds the
                                                              ' boxes.
                                                              A.EditItem.Modes.TagItemSet(1, "uses", "3")
                                                              A.RefreshDisplay()
                                                              Dim L = A.usrUses.flowPanel.Controls.OfType(Of MiserCheckBlock).Single.lblCheckBoxes
                                                              ' Refresh paints the label, so the boxes have their
                                                              ' locations before they are read.
                                                              L.Refresh()
                                                              ' MyBoxes is a private field of the MiserCheckBlock,
                                                              ' so it is read by reflection. The element at index
                                                              ' 1 has its location offset by (8, 8), which gives a
                                                              ' point on that box.
                                                              Dim Box As Point = CType(CType(GetType(MiserCheckBlock).GetField("MyBoxes", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(L.Parent), Array).GetValue(1).Location, Point) + New Size(8, 8)
                                                              Mouse(L, "OnMouseDown", Box) : Mouse(L, "OnMouseUp", Box)
                                                              L.Refresh()
                                                              ' The press is near the label's right edge, beside
                                                              ' the boxes. The move and the release are on the
                                                              ' box, so this must not count as a click.
                                                              Mouse(L, "OnMouseDown", New Point(L.Width - 2, Box.Y)) : Mouse(L, "OnMouseMove", Box) : Mouse(L, "OnMouseUp", Box)
                                                          End Sub, True)
        ' Only the first, real click counts, so uses_used stays 1.
        Assert.Equal("1", W.Run(Function() Bow.Modes.TagItem(1, "uses_used")))
    End Sub
End Class
