Imports System.Reflection
Imports GCA5Engine
Imports Xunit

' The Traits menu's Needs, Parent and Component jobs and clicks on the Classic view's rows,
' each on a new character through frmMain as the program made it: the menu is opened (its Click sets
' which items are enabled), then the item is clicked.
<Collection("Main window")>
Public Class TraitsMenuTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
        Click("menuFileNew")
    End Sub

    Private Sub Click(ByVal ParamArray Names() As String)
        For Each Name In Names
            Dim Item = CType(W.Value(Name), ToolStripItem)
            W.Run(Sub() Item.PerformClick())
        Next
    End Sub

    ''' <summary>Adds a trait of the shipped library as the library pane does and selects its row.</summary>
    Private Function AddAndSelect(ByVal Name As String, ByVal Type As TraitTypes) As GCATrait
        Dim T = W.Run(Function()
                          Dim L = Sys.CurChar.Library
                          Return W.Form.AddLibraryItemsToCharacter(New Collection From {L.Items(L.ItemPositionByNameAndExt(Name, Type, 0))})(1)
                      End Function)
        Pick(T)
        Return T
    End Function

    ''' <summary>Selects the trait's row in its Unified view list box, as a click on it does.</summary>
    Private Sub Pick(ByVal T As GCATrait)
        Dim Found = W.Run(Function()
                              Dim Look As Func(Of Control, Boolean) =
                                  Function(c) c.Controls.Cast(Of Control).Any(
                                      Function(k)
                                          Dim L = TryCast(k, ListBox)
                                          Dim i = If(L Is Nothing, -1, L.Items.Cast(Of Object).ToList.FindIndex(Function(f) TypeOf f Is RefField AndAlso CType(f, RefField).Data Is T))
                                          If i >= 0 Then L.ClearSelected() : L.SetSelected(i, True)
                                          Return i >= 0 OrElse Look(k)
                                      End Function)
                              Return Look(W.Form)
                          End Function)
        Assert.True(Found, "no row shows " & T.Name)
    End Sub

    Private Function Field(ByVal O As Object, ByVal Name As String) As Object
        Return W.Run(Function() O.GetType.GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(O))
    End Function

    <Fact>
    Public Sub NeedsCheckSelectedTellsWhatTheTraitStillNeeds()
        Dim Told = ""
        ' The user cancels the choice of prerequisites offered as Trick Shot is added, so Bow is not.
        W.DialogAction = Sub(f)
                             Told &= TryCast(f, GCA5.frmMessageRTF)?.Message
                             If TypeOf f Is GCA5.frmChoose Then CType(f, GCA5.frmChoose).btnCancel.PerformClick() Else f.DialogResult = DialogResult.Cancel
                         End Sub
        AddAndSelect("Trick Shot", TraitTypes.Perks)
        Click("menuTraits", "mnuTraitsNeedsCheckSelected")
        Assert.Contains("SK:Bow>=12", Told)
    End Sub

    <Fact>
    Public Sub RemoveFromParentTakesTheChildrenOutOfTheSelectedParent()
        Dim Child = AddAndSelect("Light Sleeper", TraitTypes.Perks)
        Dim Parent = AddAndSelect("Good Posture", TraitTypes.Perks)
        Click("menuTraits", "mnuTraitsParentAddFlag")
        Pick(Child)
        Click("menuTraits", "mnuTraitsParentAddTo")
        Assert.Equal(Parent.CollectionKey, W.Run(Function() Child.ParentKey))
        Pick(Parent)
        Click("menuTraits", "mnuTraitsParentRemoveFrom")
        Assert.Equal("", W.Run(Function() Child.ParentKey))
    End Sub

    <Fact>
    Public Sub ComponentDisableAndEnableActOnTheSelectedTemplatesComponents()
        Dim Scout = AddAndSelect("Scout", TraitTypes.Templates)
        Dim Bow = W.Run(Function() Sys.CurChar.Items.Cast(Of GCATrait).First(Function(t) t.Name = "Bow"))
        Click("menuTraits", "mnuTraitsComponentDisable")
        Assert.Equal("yes", W.Run(Function() Bow.TagItem("disabled")))
        Pick(Scout)
        Click("menuTraits", "mnuTraitsComponentEnable")
        Assert.Equal("", W.Run(Function() Bow.TagItem("disabled")))
    End Sub

    <Fact>
    Public Sub ClassicListsCaptionTheirColumnsAndEditInPlace()
        AddAndSelect("Scout", TraitTypes.Templates)
        AddAndSelect("Arrow", TraitTypes.Equipment)
        Click("toolbitClassicMode")
        Dim L = W.Form.usrTraits
        For Each Job In {"9|Level", "11|Qty"}
            W.Call("ChangeClassicTabByTraitType", CInt(Job.Split("|"c)(0)))
            Dim Heads = CType(Field(L, "CharSubHeads"), String()), Lefts = CType(Field(L, "CharColLefts"), Integer())
            Assert.Equal(Heads.Length, Lefts.Length)
            Assert.Contains(Job.Split("|"c)(1), Heads)
            ' A click on the first row in that column starts the in-place edit there.
            W.Run(Sub()
                      L.lstCharList.Refresh()
                      Dim E As New MouseEventArgs(MouseButtons.Left, 1, Lefts(Array.IndexOf(Heads, Job.Split("|"c)(1))) + 2, L.lstCharList.GetItemRectangle(0).Top + 2, 0)
                      For Each M In {"OnMouseDown", "OnMouseUp"}
                          GetType(Control).GetMethod(M, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(L.lstCharList, {E})
                      Next
                  End Sub)
            Assert.True(W.Run(Function() L.lstCharList.Controls.OfType(Of TextBox).Any), Job & " started no edit")
        Next
    End Sub

    <Fact>
    Public Sub SkillAndSpellRowsFillTheirTypeLevelAndPointsColumns()
        For Each Job In {"Knife|9", "Spark|10"}
            Dim Kind = CInt(Job.Split("|"c)(1)), T = AddAndSelect(Job.Split("|"c)(0), CType(Kind, TraitTypes))
            ' The row painted in the character list's layout: is there ink in columns 2 to 4?
            Dim Inked = W.Run(Function()
                                  Using Box As New ListBox With {.ClientSize = New Size(400, 40)}
                                      Dim LH = 0, Lefts() As Integer = Nothing, Widths() As Integer = Nothing, Ell = 0
                                      GCA5.modFuncs.ResetCharacterTraitsListSizes(Kind, LH, Lefts, Widths, Ell, Box)
                                      Using B As New Bitmap(400, LH), G = Graphics.FromImage(B)
                                          GCA5.modFuncs.DrawCharacterListBoxItem(Kind, T, Lefts, Widths, Ell, New BoxSettingsTraits, Box, New DrawItemEventArgs(G, Box.Font, New Rectangle(0, 0, 400, LH), 0, DrawItemState.None))
                                          Return String.Join(",", {2, 3, 4}.Select(Function(c) Enumerable.Range(Lefts(c), Widths(c)).Any(Function(x) Enumerable.Range(1, LH - 2).Any(Function(y) B.GetPixel(x, y).ToArgb <> Color.White.ToArgb))))
                                      End Using
                                  End Using
                              End Function)
            Assert.Equal(Job & ": True,True,True", Job & ": " & Inked)
        Next
    End Sub

    <Fact>
    Public Sub ViewportColumnsFillTheListWhenItsWidthDoesNotSplitEvenly()
        ' Two columns sized by the list's width and one by its sample text; the name column is one of
        ' the first (1) or the last (2). How far short of the list's right edge the columns end:
        Dim Gaps = W.Run(Function()
                              Dim V As New TraitViewport With {.Display = New TraitViewportDisplay}
                              V.Display.AddColumn("Name", "fullname", "name", "")
                              V.Display.AddColumn("Points", "points", "points", "99999")
                              V.Display.AddColumn("Notes", "notes", "notes", "")
                              Dim Shown As New List(Of Integer)
                              For Each Name In {1, 2}
                                  V.Display.NameColumn = Name
                                  For Each Width In {301, 302}
                                      Using Box As New ListBox With {.ClientSize = New Size(Width, 40)}
                                          Dim LH = 0, Lefts() As Integer = Nothing, Widths() As Integer = Nothing, Ell = 0
                                          GCA5.modFuncs.ResetCharacterViewportSizes(V, LH, Lefts, Widths, Ell, Box)
                                          Shown.Add(Box.ClientSize.Width - Lefts(5) - Widths(5))
                                      End Using
                                  Next
                              Next
                              Return Shown
                          End Function)
        Assert.Equal({0, 0}, Gaps.Take(2))
        ' A name column of fixed width keeps it: one of the two widths leaves a pixel over.
        Assert.Equal(1, Gaps(2) + Gaps(3))
    End Sub

    <Fact>
    Public Sub ClassicListTakesALibraryTraitDraggedOntoItWhileEmpty()
        Click("toolbitClassicMode")
        W.Call("ChangeClassicTabByTraitType", CInt(TraitTypes.Perks))
        Dim L = W.Form.usrTraits
        ' The drag as Windows Forms delivers it to the list, from the library pane's own data.
        W.Run(Sub()
                  Dim B = Sys.CurChar.Library, P = L.lstCharList.PointToScreen(New Point(10, 10))
                  Dim Data As New DataObject("GCA5.SystemTrait", New SystemTrait() {B.Items(B.ItemPositionByNameAndExt("Good Posture", TraitTypes.Perks, 0))})
                  Dim E As New DragEventArgs(Data, 0, P.X, P.Y, DragDropEffects.Move, DragDropEffects.None)
                  For Each M In {"OnDragEnter", "OnDragOver", "OnDragDrop"}
                      GetType(Control).GetMethod(M, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(L.lstCharList, {E})
                  Next
              End Sub)
        Assert.True(W.Run(Function() Sys.CurChar.ItemPositionByNameAndExt("Good Posture", TraitTypes.Perks) > 0))
    End Sub

    ''' <summary>The Classic view's Attributes tab, with its lists painted.</summary>
    Private Function Attributes() As GCA5.usrClassicTraitAttributes
        Click("toolbitClassicMode")
        W.Call("ChangeClassicTabByTraitType", CInt(TraitTypes.Stats))
        W.Run(Sub() W.Form.usrTraitAttributes.Refresh())
        Return W.Form.usrTraitAttributes
    End Function

    ''' <summary>Hands a mouse, key, drag or draw event to the control as Windows Forms delivers it.</summary>
    Private Sub Send(ByVal C As Control, ByVal Method As String, ByVal E As EventArgs)
        W.Run(Sub() C.GetType.GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {E.GetType}, Nothing).Invoke(C, {E}))
    End Sub

    ''' <summary>Presses and releases the left button at P over the list, as Windows Forms delivers a click.</summary>
    Private Sub ClickAt(ByVal L As ListBox, ByVal P As Point)
        For Each M In {"OnMouseDown", "OnMouseUp"}
            Send(L, M, New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0))
        Next
    End Sub

    <Fact>
    Public Sub ClassicAttributesCopyOnceAKey()
        Dim L = Attributes(), Copies = 0
        AddHandler L.CopyItems, Sub(s) Copies += 1
        Send(L.lstCharList, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.C))
        Assert.Equal(1, Copies)
    End Sub

    <Fact>
    Public Sub ClassicAttributesKeepTheirSelectionThroughARebuild()
        Dim L = Attributes()
        For Each List In {L.lstCharList, L.lstAllTraits}
            W.Run(Sub()
                      List.ClearSelected()
                      List.SetSelected(0, True)
                      List.SetSelected(2, True)
                      L.ReBuildCharItems()
                  End Sub)
            Assert.Equal({0, 2}, W.Run(Function() List.SelectedIndices.Cast(Of Integer).ToArray))
        Next
    End Sub

    <Fact>
    Public Sub ClassicAttributesIgnoreADropBelowTheirLastRow()
        Dim L = Attributes(), Lst = L.lstCharList
        Dim First = W.Run(Function() CType(Lst.Items(0), RefField).Data)
        ' Row 1 dragged to the blank space under the rows.
        Dim E = W.Run(Function()
                          Dim P = Lst.PointToScreen(New Point(10, Lst.GetItemRectangle(Lst.Items.Count - 1).Bottom + 4))
                          Return New DragEventArgs(New DataObject("GCA5.RefField.1", New RefField() {Lst.Items(1)}), 0, P.X, P.Y, DragDropEffects.Move, DragDropEffects.None)
                      End Function)
        For Each M In {"OnDragEnter", "OnDragOver", "OnDragDrop"}
            Send(Lst, M, E)
        Next
        Assert.Same(First, W.Run(Function() CType(Lst.Items(0), RefField).Data))
    End Sub

    <Fact>
    Public Sub ClassicAttributeScoreEditsTheClickedRow()
        Dim L = Attributes(), Lst = L.lstCharList
        ' A click in the score column of the first row edits that row, whichever row was painted last.
        Dim T = W.Run(Function() CType(Lst.Items(0), RefField).Data)
        ClickAt(Lst, W.Run(Function() New Point(CType(Field(L, "MainColLefts"), Integer())(Array.IndexOf(CType(Field(L, "SubHeads"), String()), "Score")) + 2, Lst.GetItemRectangle(0).Top + 2)))
        W.Run(Sub()
                  Dim Box = Lst.Controls.OfType(Of TextBox).Single
                  Box.Text = "13"
                  Lst.Focus()
              End Sub)
        Assert.Equal("13", W.Run(Function() T.TagItem("score")))
    End Sub

    <Fact>
    Public Sub ClassicAttributesCategoryBoxDrawsTheCustomFilter()
        Dim L = Attributes(), Old = W.Run(Function() GCA5.UIConfig.CustomFilter(1))
        Try
            W.Run(Sub()
                      GCA5.UIConfig.UseCustomFilter(1) = True
                      GCA5.UIConfig.CustomFilter(1) = "catany: Basic"
                      L.Rebuild()
                  End Sub)
            ' Every entry is drawn, as the owner-drawn box does when it drops down.
            For i = 0 To W.Run(Function() L.comboCats.Items.Count) - 1
                Using B As New Bitmap(200, 20), G = Graphics.FromImage(B)
                    Send(L.comboCats, "OnDrawItem", New DrawItemEventArgs(G, L.comboCats.Font, New Rectangle(0, 0, 200, 20), i, DrawItemState.None))
                End Using
            Next
        Finally
            W.Run(Sub()
                      GCA5.UIConfig.UseCustomFilter(1) = False
                      GCA5.UIConfig.CustomFilter(1) = Old
                      L.Rebuild()
                  End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TagGroupingListsTraitsWhateverTheSpellingOfTheirValues()
        ' Advantages grouped by a tag: values differing only in case, numbers written two ways, and
        ' chosen values that every trait matches each still list both traits.
        Dim A = AddAndSelect("Alertness", TraitTypes.Advantage), V = AddAndSelect("Night Vision", TraitTypes.Advantage)
        Dim Shown = W.Run(Function() W.Dialogs.Count)
        For Each Values In {({"Foo", "foo", ""}), ({"1.50", "2", ""}), ({"Alpha", "Alpha", "Alpha"})}
            W.Run(Sub()
                      A.TagItem("grp") = Values(0)
                      V.TagItem("grp") = Values(1)
                      With Sys.CurChar.TraitGrouping(TraitTypes.Advantage)
                          .GroupingType = TraitGroupingType.ByTag
                          .SpecifiedTag = "grp"
                          .SpecifiedValuesOnly = Values(2) <> ""
                          .SpecifiedValuesList = Values(2)
                      End With
                  End Sub)
            W.Call("UpdateUIUnifiedView")
            ' A failed rebuild is reported in a message box.
            Assert.Equal(Shown, W.Run(Function() W.Dialogs.Count))
            Pick(A)
            Pick(V)
        Next
    End Sub

    ''' <summary>The Unified view's Skills box, with Bow and Knife added; Bow's row is clicked once.</summary>
    Private Function SkillsBox(ByRef Bow As GCATrait) As GCA5.BoxTraitList_Plugin
        Bow = AddAndSelect("Bow", TraitTypes.Skills)
        AddAndSelect("Knife", TraitTypes.Skills)
        Dim B = W.Run(Function()
                          Dim All As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(k) All(k).Prepend(k))
                          Return All(W.Form).OfType(Of GCA5.BoxTraitList_Plugin).First(Function(x) x.ItemType = TraitTypes.Skills)
                      End Function)
        ClickAt(B.lstBox, W.Run(Function() New Point(B.lstBox.Width \ 3, B.lstBox.GetItemRectangle(0).Top + 2)))
        Return B
    End Function

    <Fact>
    Public Sub UnifiedSkillButtonActsOnItsRowWhenAnotherRowWasPaintedLast()
        ' Bow's row (the first) is selected and every row repainted, Knife's last; then Bow's plus
        ' button is clicked.
        Dim Bow As GCATrait = Nothing, L = SkillsBox(Bow).lstBox, Before = W.Run(Function() Bow.BasePoints)
        Dim Plus = W.Run(Function()
                             L.ClearSelected()
                             L.SetSelected(0, True)
                             L.Refresh()
                             Dim O = CType(L.Items(0), RefField).FieldObjects.Cast(Of FieldObject).First(Function(b) b.ObjectType = FOType.Plus)
                             Return New Point(O.Left + 2, O.Top + 2 - CType(L.Items(L.TopIndex), RefField).Top)
                         End Function)
        ClickAt(L, Plus)
        Assert.True(W.Run(Function() Bow.BasePoints) > Before)
    End Sub

    <Fact>
    Public Sub UnifiedSkillCellEditsTheClickedRow()
        ' With in-column editing on, Bow's Points cell is clicked after every row was repainted.
        Dim Bow As GCATrait = Nothing, B = SkillsBox(Bow), L = B.lstBox
        Dim Heads = CType(Field(B, "CharSubHeads"), String()), Lefts = CType(Field(B, "CharColLefts"), Integer())
        Try
            W.Run(Sub()
                      B.AllowInColumnEdits = True
                      B.RebuildDisplay()
                      L.Refresh()
                  End Sub)
            ClickAt(L, W.Run(Function() New Point(Lefts(Array.IndexOf(Heads, "Points")) + 2, L.GetItemRectangle(0).Top + 2)))
            W.Run(Sub()
                      L.Controls.OfType(Of TextBox).Single.Text = "4"
                      L.Focus()
                  End Sub)
        Finally
            W.Run(Sub()
                      B.AllowInColumnEdits = False
                      B.RebuildDisplay()
                  End Sub)
        End Try
        Assert.Equal(4.0, W.Run(Function() Bow.BasePoints))
    End Sub

    <Fact>
    Public Sub ClassicSkillCellEditsTheClickedRow()
        ' The first row's Points cell is clicked after every row was repainted, the last row last.
        AddAndSelect("Bow", TraitTypes.Skills)
        AddAndSelect("Knife", TraitTypes.Skills)
        Click("toolbitClassicMode")
        W.Call("ChangeClassicTabByTraitType", CInt(TraitTypes.Skills))
        Dim L = W.Form.usrTraits.lstCharList, T = W.Run(Function() CType(L.Items(0), RefField).Data)
        Dim Heads = CType(Field(W.Form.usrTraits, "CharSubHeads"), String()), Lefts = CType(Field(W.Form.usrTraits, "CharColLefts"), Integer())
        W.Run(Sub() L.Refresh())
        ClickAt(L, W.Run(Function() New Point(Lefts(Array.IndexOf(Heads, "Points")) + 2, L.GetItemRectangle(0).Top + 2)))
        W.Run(Sub()
                  L.Controls.OfType(Of TextBox).Single.Text = "4"
                  L.Focus()
              End Sub)
        Assert.Equal(4.0, W.Run(Function() T.BasePoints))
    End Sub

    <Fact>
    Public Sub ClassicCategoryBoxDrawsTheEntriesItLists()
        ' The character lacks one of the library's skill categories, so the box is owner-drawn, and a
        ' custom filter is listed; each entry draws the text the box lists there.
        Click("toolbitClassicMode")
        W.Call("ChangeClassicTabByTraitType", CInt(TraitTypes.Skills))
        Dim L = W.Form.usrTraits, Old = W.Run(Function() GCA5.UIConfig.CustomFilter(TraitTypes.Skills))
        Try
            Dim Wrong = W.Run(Function()
                                  Sys.CurChar.Cats.Remove(Sys.CurChar.Cats.Cast(Of Category).Last(Function(k) k.ItemType = TraitTypes.Skills).CollectionKey)
                                  Sys.CurChar.InitCombinedCatList()
                                  GCA5.UIConfig.UseCustomFilter(TraitTypes.Skills) = True
                                  GCA5.UIConfig.CustomFilter(TraitTypes.Skills) = "catany: Combat"
                                  L.ReBuildCharItems()
                                  Return Enumerable.Range(1, L.comboCats.Items.Count - 1).Where(
                                      Function(i)
                                          Using B As New Bitmap(200, 20), G = Graphics.FromImage(B), R As New Bitmap(200, 20), H = Graphics.FromImage(R), F As New StringFormat(StringFormatFlags.NoWrap) With {.LineAlignment = StringAlignment.Center}
                                              L.comboCats.GetType.GetMethod("OnDrawItem", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(L.comboCats, {New DrawItemEventArgs(G, L.comboCats.Font, New Rectangle(0, 0, 200, 20), i, DrawItemState.None)})
                                              H.Clear(SystemColors.Window)
                                              H.DrawString(L.comboCats.Items(i), L.comboCats.Font, SystemBrushes.ControlText, New RectangleF(16, 0, 184, 20), F)
                                              ' The text is compared right of the flag icon's column.
                                              Return Enumerable.Range(0, 184 * 20).Any(Function(p) B.GetPixel(16 + p Mod 184, p \ 184) <> R.GetPixel(16 + p Mod 184, p \ 184))
                                          End Using
                                      End Function).ToArray
                              End Function)
            Assert.Empty(Wrong)
        Finally
            W.Run(Sub()
                      GCA5.UIConfig.UseCustomFilter(TraitTypes.Skills) = False
                      GCA5.UIConfig.CustomFilter(TraitTypes.Skills) = Old
                  End Sub)
        End Try
    End Sub
End Class
