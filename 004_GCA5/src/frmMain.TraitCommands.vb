Imports GCA5Engine

' The trait actions of the Traits menu, the right-click menus and frmTraitDialog. Each works on
' the current selection (MyCurrentlySelectedItems) of the current character and refreshes it.
Partial Public Class frmMain

    ''' <summary>Sets one tag on every selected trait ("" removes it) and refreshes the display.</summary>
    Private Sub SetSelectedTraitsTag(ByVal TagName As String, ByVal Value As String)
        If MyCurrentlySelectedItems Is Nothing OrElse MyCurrentlySelectedItems.Count = 0 Then Exit Sub
        For Each ct As GCATrait In MyCurrentlySelectedItems
            ct.TagItem(TagName) = Value
            ct.Owner.RefreshList(ct.ItemType) = True
        Next
        RefreshCharDisplay()
    End Sub

    Public Sub HighlightChange(ByVal ColorName As String)
        SetSelectedTraitsTag("highlight", ColorName)
    End Sub
    Public Sub HighlightOn() Handles mnuTraitsHighlightOn.Click, mnuRightClickHighlightOn.Click
        SetSelectedTraitsTag("highlight", "yes")
    End Sub
    Public Sub HighlightOff() Handles mnuTraitsHighlightOff.Click, mnuRightClickHighlightOff.Click
        SetSelectedTraitsTag("highlight", "")
    End Sub
    Public Sub GMSOn() Handles mnuTraitsGMSheetOn.Click, mnuRightClickGMSheetOn.Click
        SetSelectedTraitsTag("gms", "yes")
    End Sub
    Public Sub GMSOff() Handles mnuTraitsGMSheetOff.Click, mnuRightClickGMSheetOff.Click
        SetSelectedTraitsTag("gms", "")
    End Sub
    Public Sub ParentMake() Handles mnuTraitsParentAddFlag.Click, mnuRightClickParentAddFlag.Click
        SetSelectedTraitsTag("isparent", "yes")
    End Sub
    Public Sub ParentUnMake() Handles mnuTraitsParentRemoveFlag.Click, mnuRightClickParentRemoveFlag.Click
        SetSelectedTraitsTag("isparent", "")
    End Sub

    ''' <summary>Collapses expanded parents among the selected traits and expands collapsed ones.</summary>
    Public Sub CurrentlySelected_ExpandOrCollapse()
        If MyCurrentlySelectedItems Is Nothing Then Exit Sub
        For Each ct As GCATrait In MyCurrentlySelectedItems
            ct.TagItem("collapse") = If(ct.TagItem("collapse") = "", "yes", "")
            ct.Owner.RefreshList(ct.ItemType) = True
        Next
        RefreshCharDisplay()
    End Sub
    Public Sub ExpandCollapse()
        CurrentlySelected_ExpandOrCollapse()
    End Sub

    ''' <summary>Runs one character action on each selected trait, then updates the lists.</summary>
    Private Sub ForSelectedTraits(ByVal Action As Action(Of GCACharacter, GCATrait))
        If CurChar Is Nothing OrElse MyCurrentlySelectedItems Is Nothing OrElse MyCurrentlySelectedItems.Count = 0 Then Exit Sub
        SaveTempBackups()
        For Each ct As GCATrait In MyCurrentlySelectedItems
            Action(CurChar, ct)
            CurChar.RefreshList(ct.ItemType) = True
        Next
        CurChar.Calculate()
        ListsChanged(True)
    End Sub

    Public Sub ActivateTraits() Handles mnuTraitsBonusesOn.Click, mnuRightClickBonusesOn.Click
        ForSelectedTraits(Sub(c, t) c.ReActivateItem(t.CollectionKey))
    End Sub
    Public Sub DeActivateTraits() Handles mnuTraitsBonusesOff.Click, mnuRightClickBonusesOff.Click
        ForSelectedTraits(Sub(c, t) c.DeActivateItem(t.CollectionKey))
    End Sub
    Public Sub EnableComponents() Handles mnuRightClickComponentEnable.Click
        ForSelectedTraits(Sub(c, t) c.EnableItem(t))
    End Sub
    Public Sub DisableComponents() Handles mnuRightClickComponentDisable.Click
        ForSelectedTraits(Sub(c, t) c.DisableItem(t))
    End Sub
    ''' <summary>
    ''' The Traits menu's Component items (enabled on a selected template) act on the components
    ''' ("pkids") of the selected templates.
    ''' </summary>
    Private Sub TraitsComponentEnableOrDisable(sender As Object, e As EventArgs) Handles mnuTraitsComponentEnable.Click, mnuTraitsComponentDisable.Click
        ForSelectedTraits(Sub(c, t)
                              For Each k As String In ParseArray(t.TagItem("pkids"))
                                  Dim Part As GCATrait = c.Items("k" & k)
                                  If Part Is Nothing Then Continue For
                                  If sender Is mnuTraitsComponentEnable Then c.EnableItem(Part) Else c.DisableItem(Part)
                                  c.RefreshList(Part.ItemType) = True
                              Next
                          End Sub)
    End Sub
    Public Sub AddToCurrentLoadout() Handles mnuTraitsLoadoutAdd.Click, mnuRightClickLoadoutAdd.Click
        ForSelectedTraits(Sub(c, t) c.LoadOuts(c.CurrentLoadout).AddItem(t))
    End Sub
    Public Sub RemoveFromCurrentLoadout() Handles mnuTraitsLoadoutRemove.Click, mnuRightClickLoadoutRemove.Click
        ForSelectedTraits(Sub(c, t) c.LoadOuts(c.CurrentLoadout).RemoveItem(t))
    End Sub

    ''' <summary>Takes the selected traits out of their parents.</summary>
    Public Sub ChildUnMake() Handles mnuRightClickParentRemoveFrom.Click
        ForSelectedTraits(Sub(c, t)
                              If t.ParentKey <> "" Then c.Items(t.ParentKey).RemoveChild(t)
                          End Sub)
    End Sub
    ''' <summary>The Traits menu's Remove From (enabled on a selected parent) takes its children out of it.</summary>
    Private Sub TraitsParentRemoveFrom() Handles mnuTraitsParentRemoveFrom.Click
        ForSelectedTraits(Sub(c, t)
                              For i As Integer = t.Children.Count To 1 Step -1
                                  t.RemoveChild(t.Children(i))
                              Next
                          End Sub)
    End Sub

    ''' <summary>
    ''' Puts the selected traits under a parent the user picks among the character's parents
    ''' (traits flagged isparent) of the same list.
    ''' </summary>
    Public Sub ChildMake() Handles mnuTraitsParentAddTo.Click, mnuRightClickParentAddTo.Click
        If CurChar Is Nothing OrElse MyCurrentlySelectedItems Is Nothing OrElse MyCurrentlySelectedItems.Count = 0 Then Exit Sub
        Dim Parents As New Collection
        Dim Names As New Collection
        For Each ct As GCATrait In CurChar.ItemsByType(MyCurrentlySelectedItems(1).ItemType)
            If ct.TagItem("isparent") <> "" AndAlso Not MyCurrentlySelectedItems.Contains(ct.CollectionKey) Then
                Parents.Add(ct)
                Names.Add(ct.FullNameTL)
            End If
        Next
        Dim Pick As Integer = QuickUserSelection("Add to Parent", "Choose the parent for the selected traits.", Names)
        If Pick < 1 Then Exit Sub
        Dim NewParent As GCATrait = Parents(Pick)
        ForSelectedTraits(Sub(c, t)
                              If t.ParentKey <> "" Then c.Items(t.ParentKey).RemoveChild(t)
                              NewParent.AddChild(t)
                          End Sub)
    End Sub

    Public Sub NeedsCheckAll() Handles mnuTraitsNeedsCheckAll.Click, mnuRightClickNeedsCheckAll.Click
        If CurChar Is Nothing Then Exit Sub
        CurChar.NeedsCheckAll(MyCurrentListType)
    End Sub
    Public Sub NeedsCheckSelected() Handles mnuTraitsNeedsCheckSelected.Click, mnuRightClickNeedsCheckSelected.Click
        If CurChar Is Nothing OrElse MyCurrentlySelectedItems Is Nothing Then Exit Sub
        CurChar.NeedsCheckSelected(MyCurrentlySelectedItems, MyCurrentListType)
    End Sub

    ''' <summary>
    ''' Pastes what Copy Traits or Copy Mods put on the clipboard: traits go into the current
    ''' character, modifiers onto each selected trait.
    ''' </summary>
    Public Sub PasteFromClipboard() Handles mnuTraitsPaste.Click, mnuRightClickPaste.Click
        If CurChar Is Nothing OrElse Not Clipboard.ContainsText Then Exit Sub
        Dim Fragment As String = Clipboard.GetText
        SaveTempBackups()
        If Fragment.Contains("<trait") Then
            CurChar.XMLInsertTraitsFragment(Fragment)
        ElseIf MyCurrentlySelectedItems IsNot Nothing Then
            For Each ct As GCATrait In MyCurrentlySelectedItems
                CurChar.XMLInsertModsFragment(Fragment, ct)
            Next
        End If
        ListsChanged(True)
    End Sub

    ''' <summary>Shows the type-ahead search text of a trait list in the status bar.</summary>
    Public Sub StatusSearchShow(ByVal SearchText As String, Optional ByVal Matches As Integer = 0)
        statusSearch.Text = "Find: " & SearchText
        statusSearch.Visible = True
    End Sub
    Public Sub StatusSearchHide()
        statusSearch.Text = ""
        statusSearch.Visible = False
    End Sub

End Class
