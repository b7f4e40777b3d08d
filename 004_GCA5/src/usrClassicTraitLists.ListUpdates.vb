' Builds and refreshes the two lists of a trait-editing control: the library list of system traits
' that can be added, and the character list of traits the character already has. CreateFields
' walks the character's traits in the configured order and filters them by the current category
' mode and the highlight override. For each trait it keeps, it calls AddField, which appends a
' RefField and then recurses into components and children, so nested rows always follow their
' parent in Fields. CreateFields then stamps every field with a bitmask of tree-line levels.
' UpdateCharList turns Fields into list rows with cumulative pixel tops and restores the
' selection, while RefreshCharList remeasures and repaints only dirty rows.
Option Explicit On

Imports GCA5Engine

Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Fills Fields from MyTraits for the character list. It only appends to Fields, so anything
    ''' already there stays ahead of the new rows; UpdateCharList and RefreshCharList read the
    ''' result.
    ''' </summary>
    Private Sub CreateFields()
        ' Figure out the tree order. Start at the top.
        'First go through the top level and find any that have component items.
        ' Mark these as components and
        ' Mark the next level as well,
        'then
        Dim j As Integer
        Dim curField As RefField
        Dim curHighestLevel As Integer
        Dim curLevelLinesUsed As Integer

        Dim curItem As GCATrait
        Dim curCat As String
        Dim doingCat As String
        Dim ShowCat As Boolean = True
        Dim doingCatX As Boolean
        Dim k As Integer

        Dim junk As Integer

        Dim extcat As String
        Dim curkey As String = ""

        ' When the character allows user trait ordering and no OrderBy is set, items are read
        ' through DirectItem instead of the default indexer.
        doingCatX = MyCharacter.AllowUserTraitOrdering
        DoingOrderBy = False
        junk = 0
        k = 0
        doingCat = UIConfig.CurDisplayCat(MyCurrentListType).ToLower
        extcat = ""
        ' A non-empty OrderBy sorts MyTraits and sets DoingOrderBy, which switches both this loop
        ' and AddField's child handling to ordered access.
        If UIConfig.OrderBy(MyCurrentListType) <> "" Then
            MyTraits.OrderBy(UIConfig.OrderBy(MyCurrentListType))
            DoingOrderBy = True
        End If
        MyTraits.OrderItems()
        k = 0
        ' k encodes the category mode: 0 for all, 1 to 3 for catany, catall and catnone, 4 to 6
        ' for their x forms, which invert the match, and 10 for a single category name tested with
        ' InCat. Each length check comes first so Substring never reads past a short string.
        If doingCat = "all categories" Or doingCat = "" Then
            k = 0
        ElseIf Len(doingCat) >= 7 AndAlso doingCat.Substring(0, 7) = "catany:" Then
            k = 1
        ElseIf Len(doingCat) >= 7 AndAlso doingCat.Substring(0, 7) = "catall:" Then
            k = 2
        ElseIf Len(doingCat) >= 8 AndAlso doingCat.Substring(0, 8) = "catnone:" Then
            k = 3
        ElseIf Len(doingCat) >= 8 AndAlso doingCat.Substring(0, 8) = "catxany:" Then
            k = 4
        ElseIf Len(doingCat) >= 8 AndAlso doingCat.Substring(0, 8) = "catxall:" Then
            k = 5
        ElseIf Len(doingCat) >= 9 AndAlso doingCat.Substring(0, 9) = "catxnone:" Then
            k = 6
        Else
            k = 10
        End If
        Select Case k
            Case 1, 2, 3, 4, 5, 6 ' catany, catall, catnone, catxany, catxall, catxnone
                ' InStr gives the 1-based colon position, so Substring(j + 1) starts two
                ' characters after the colon in 0-based terms; for "catany: a, b" j is 7 and
                ' extcat is "a, b".
                j = InStr(1, doingCat, ":")
                extcat = doingCat.Substring(j + 1)
        End Select

        ' Indexes are 1-based. The item comes from OrderedItem when sorting, from DirectItem under
        ' user ordering, and otherwise from the default indexer.
        For junk = 1 To MyTraits.Count
            If DoingOrderBy Then
                curItem = MyTraits.OrderedItem(junk)
            Else
                If doingCatX Then
                    curItem = MyTraits.DirectItem(junk)
                Else
                    curItem = MyTraits(junk)
                End If
            End If
            If Not ValidTrait(curItem) Then Continue For

            ShowCat = True

            ' Items with a parent are not added here; AddField adds them when it recurses through
            ' their parent's children, so adding them at the top level too would list them twice.
            If curItem.ParentKey <> "" Then
                ShowCat = False
            End If

            ' An item with a keep tag is skipped at the top level when the item keyed "k" plus
            ' that tag belongs to this same list type; the check only runs while components are
            ' shown.
            If UIConfig.ShowComponents(MyCurrentListType) AndAlso ShowCat AndAlso curItem.TagItem("keep") <> "" Then
                curkey = "k" & curItem.TagItem("keep")
                If MyCharacter.Items(curkey).ItemType = MyCurrentListType Then
                    ShowCat = False
                End If
            End If
            If Not ShowCat Then Continue For

            ' The highlight override bypasses the category filter. An empty setting means normal
            ' filtering. With "yes", every item with a highlight tag is added. With any other
            ' value, only items whose highlight tag equals it, ignoring case, are forced in, and
            ' the rest fall through to the filter below.
            If UIConfig.OverrideCategoryDisplayWhenHighlighted = "" Then
                GoTo next_check
            End If
            If UIConfig.OverrideCategoryDisplayWhenHighlighted.ToLower = "yes" Then
                ' we want this shown regarldess
                If curItem.TagItem("highlight") = "" Then
                    GoTo next_check
                End If
                AddField(curItem, 0, False, Nothing)
                Continue For
            Else
                ' only want this shown if there is matching highlight text
                If curItem.TagItem("highlight").ToLower = UIConfig.OverrideCategoryDisplayWhenHighlighted.ToLower Then
                    AddField(curItem, 0, False, Nothing)
                    Continue For
                End If
            End If
next_check:
            ' Cases 4 to 6 invert cases 1 to 3: an item whose cat tag passes CatAny, CatAll or
            ' CatNone is dropped.
            Select Case k
                Case 0
                    AddField(curItem)
                Case 1
                    If Not CatAny(curItem.TagItem("cat"), extcat) Then
                        Continue For
                    End If
                    AddField(curItem)
                Case 2
                    If Not CatAll(curItem.TagItem("cat"), extcat) Then
                        Continue For
                    End If
                    AddField(curItem)
                Case 3
                    If Not CatNone(curItem.TagItem("cat"), extcat) Then
                        Continue For
                    End If
                    AddField(curItem)
                Case 4
                    If CatAny(curItem.TagItem("cat"), extcat) Then
                        Continue For
                    End If
                    AddField(curItem)
                Case 5
                    If CatAll(curItem.TagItem("cat"), extcat) Then
                        Continue For
                    End If
                    AddField(curItem)
                Case 6
                    If CatNone(curItem.TagItem("cat"), extcat) Then
                        Continue For
                    End If
                    AddField(curItem)
                Case Else
                    ' Any other mode is a single category name, matched against the item's cat tag
                    ' by InCat.
                    curCat = curItem.TagItem("cat")
                    If InCat(doingCat, curCat) Then
                        AddField(curItem)
                    End If
            End Select
        Next
        ' Nothing passed the filters, so there are no rows to mark with tree lines.
        If Fields.Count = 0 Then
            Exit Sub
        End If
        ' Now we go through and find all the top level items
        ' Determine if it contains components or if it is one.
        ' Decrease the count of each parent item if it is also
        ' a child item. Start with the next highest level on the tree.
        ' Items with only parents and no children are still a
        ' bottom component and only their component order is used.
        curHighestLevel = 0
        curLevelLinesUsed = 0
        ' Walking from the bottom up, each field's OutsideComponentLinesToDraw gets a bitmask with
        ' bit 2^level set for each nesting level whose vertical tree line passes its row.
        ' IsComponent holds the level that AddField assigned.
        curHighestLevel = CInt(Fields(Fields.Count - 1).IsComponent) 'start with the last one
        curLevelLinesUsed = CInt((2 ^ curHighestLevel))
        ' Example with levels 0, 1, 2, 1: the mask starts at 2; row 3 keeps 2; row 2 is deeper,
        ' giving 2 Or 4 = 6; row 1 is shallower, giving 6 Xor 4 = 2, then Or 2 = 2; row 0 gives 2
        ' Xor 2 = 0, then Or 1 = 1.
        For j = Fields.Count - 1 To 0 Step -1
            curField = CType(Fields.Item(j), RefField)
            ' Going deeper adds the new level's bit to the mask of the row below, keeping the
            ' lines of outer levels that continue downward.
            If curField.IsComponent > curHighestLevel Then
                curHighestLevel = curField.IsComponent
                If j + 1 < Fields.Count Then
                    curLevelLinesUsed = CInt(Fields(j + 1).OutsideComponentLinesToDraw Or (2 ^ curField.IsComponent))
                End If
            ElseIf curField.IsComponent < curHighestLevel Then
                ' change to the current level, don't go down to 0 because there is nothing
                ' at the root level
                curLevelLinesUsed = curLevelLinesUsed Xor CInt((2 ^ curHighestLevel))
                ' Going shallower clears only the bit of the level being left and then sets the
                ' new level's bit; the bits of any levels in between stay as they were.
                curHighestLevel = curField.IsComponent
                curLevelLinesUsed = curLevelLinesUsed Or CInt((2 ^ curHighestLevel))
            End If
            curField.OutsideComponentLinesToDraw = curLevelLinesUsed
        Next
    End Sub

    ''' <summary>
    ''' Appends a row for curItem, then rows for its components (from the pkids tag) and its
    ''' children, each one level deeper, by recursion. Fields ends up in depth-first order with each
    ''' parent before its nested rows. ParentField and IsLastComponent are stored only for nested
    ''' rows.
    ''' </summary>
    Private Sub AddField(ByVal curItem As GCATrait, Optional ByVal SubComponentLevel As Integer = 0, Optional ByVal IsLastComponent As Boolean = False, Optional ByVal ParentField As RefField = Nothing)
        Dim curField As New RefField
        Dim curChild As GCATrait
        Dim j As Integer
        Dim curkey As String, tempstr As String
        Dim ary() As String, ary2() As String

        curField.Data = curItem
        curField.LinePen = New Pen(MyCharColorProfile.TraitForeColor)
        curField.Height = LineHeight ' Set the initial height just in case somehow it doesn't get measured later.
        ' The row is added before the recursion so the parent's row precedes its nested rows.
        Fields.Add(curField)
        ' This allows for sorting Advantages, Disadvantages, and quirks by the point value
        ' where combos and multilevels are all treated as being as bad as the worst part of the combo.
        If ItemType = 9 Then
            ' Only ItemType 9 gets IsCombo set; a non-empty combolevel tag marks the row as a
            ' combo.
            If curItem.TagItem("combolevel") <> "" Then
                curField.IsCombo = True
            Else
                curField.IsCombo = False
            End If
        End If
        curField.IsComponent = SubComponentLevel
        If SubComponentLevel > 0 Then
            curField.ComponentParent = ParentField
            curField.IsLastComponent = IsLastComponent
        End If

        ' First deal with the components. then deal with the children
        If UIConfig.ShowComponents(MyCurrentListType) Then
            ' pkids is a comma list of component ids; each id gets a "k" prefix to form the
            ' character item key. Components are read only when this list type shows components.
            tempstr = Trim(curItem.TagItem("pkids"))
            If tempstr <> "" Then
                ' With a collapse tag, the jump lands on the children section, whose own collapse
                ' check also skips it, so a collapsed item shows nothing beneath it.
                If curItem.TagItem("collapse") <> "" Then
                    ' if collapsed then don't show the components or the children
                    ' continue with the next child (or next cat)
                    GoTo skip_component
                End If
                ReDim ary(0)
                ary = ParseArray(tempstr, ",", CType(0, ParserMatch))
                ' The loop reads entries 1 through UBound, and the entry at UBound is passed as
                ' the last component so the tree line can end there.
                For j = 1 To UBound(ary)
                    curkey = "k" & ary(j)
                    curChild = MyCharacter.Items(curkey)
                    ' A key with no matching character item is skipped without adding a row.
                    If curChild IsNot Nothing Then
                        AddField(curChild, SubComponentLevel + 1, j = UBound(ary), curField)  'these items are always visible becuase
                        ' you get to see all the components even if the some should be removed
                        ' if you don't want the component then don't put it in the character
                    End If
                Next
            End If
        End If
skip_component:
        ' To avoid duplicates, ignore anything that doesn't have children and components
        If curItem.Children.Count > 0 Then
            If curItem.TagItem("collapse") <> "" Then
                ' if collapsed then don't show the children but show
                ' the components.
                ' works because using recursion to get at children
                GoTo skip_children
            End If
            ' When sorting, children are ordered with the same OrderBy as the top level before
            ' their keys are taken, so nested rows follow the list's sort.
            If DoingOrderBy Then
                curItem.Children.OrderBy(UIConfig.OrderBy(MyCurrentListType))
                curItem.Children.OrderItems()
                tempstr = curItem.ChildKeyList(True)
            Else
                tempstr = curItem.ChildKeyList(False)
            End If
            If tempstr <> "" Then
                ReDim ary2(0)
                ary2 = ParseArray(tempstr, ",", CType(0, ParserMatch))
                For j = 1 To UBound(ary2)
                    ' Child keys are used as returned by ChildKeyList, without the "k" prefix
                    ' added to pkids entries.
                    curChild = MyCharacter.Items(ary2(j))
                    If curChild IsNot Nothing Then
                        AddField(curChild, SubComponentLevel + 1, j = UBound(ary2), curField)  'these items are always visible becuase
                        ' you get to see all the components even if the some should be removed
                        ' if you don't want the component then don't put it in the character
                    End If
                Next
            End If
        End If
skip_children:
    End Sub


    ''' <summary>
    ''' Sends the library rows selected in lstSysList to the main form for adding. SelectedItems is
    ''' cleared first so the next UpdateCharList selects traits by their IsAdding flag instead of
    ''' restoring the old selection.
    ''' </summary>
    Public Sub AddItems()
        Dim tempCollection As New Collection
        ' Add the items to the characterusing the master function that will
        ' call the master function that deals with the undo list
        Dim tempitem As SystemTrait

        SelectedItems.Clear()

        For Each tempitem In lstSysList.SelectedItems
            tempCollection.Add(tempitem)
        Next

        frmMain.AddLibraryItemsToCharacter(tempCollection, False)

        RaiseEvent AddButtonClick(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' Gathers the traits behind the selected character rows, passes them to frmMain.DeleteItems,
    ''' and then raises RemoveButtonClick for listeners.
    ''' </summary>
    Public Sub RemoveItems()
        Dim tempcol As New SortedTraitCollection
        ' Remove the items to the characterusing the master function that will
        ' call the master function that deals with the undo list
        Dim tempfield As RefField

        For Each tempfield In lstCharList.SelectedItems
            tempcol.Add(CType(tempfield.Data, GCATrait))
        Next

        PreserveSelected = False

        frmMain.DeleteItems(tempcol)

        RaiseEvent RemoveButtonClick(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds lstSysList from MyListItems for the current display category and redraws the
    ''' library header. Items tagged invisible never appear. NoShowCats applies only in
    ''' all-categories mode, and FilterText applies only in that mode and in single-category mode.
    ''' All-categories mode reads items in their default order, and every other mode reads them
    ''' through OrderedItem.
    ''' </summary>
    Private Sub UpdateSysList(Optional ByVal DoNotRebuildNoShowCatListBox As Boolean = False)
        Dim curItem As SystemTrait
        Dim jj As Integer
        Dim cat As String
        Dim ShowCat As Boolean = True
        Dim AllCat As Boolean = False
        Dim doingCat As String

        doingCat = UIConfig.CurDisplayCat(MyCurrentListType).ToLower

        ' Items with invisible cats should not be displayed.
        ' changes made to support Invisible Category.
        ShowCat = True

        ' The no-show categories panel stays disabled while the list is rebuilt and is enabled
        ' again after UpdateNoShowCats runs.
        pnlNoShowCats.Enabled = False

        If doingCat = "all categories" Or doingCat = "" Then
            AllCat = True
        Else
            AllCat = False
        End If
        Dim jklm As Integer
        Dim secondstr As String
        If AllCat Then
            lstSysList.BeginUpdate()
            lstSysList.Items.Clear()
            For jj = 1 To MyListItems.Count ' go through the items
                curItem = MyListItems(jj)
                If curItem.TagItem("invisible") <> "" Then
                    Continue For
                End If
                ' changes made to support Invisible Category.
                ShowCat = True
                ' An item is hidden when its Category is in any NoShowCats entry.
                For Each tempstr As String In NoShowCats
                    If InCat(tempstr, curItem.Category) Then
                        ShowCat = False
                        Exit For
                    End If
                Next
                If ShowCat Then
                    ' The text filter is a case-insensitive substring match on FullNameTL.
                    If FilterText = "" Then
                        lstSysList.Items.Add(curItem)
                    Else
                        If curItem.FullNameTL.ToLower.Contains(FilterText.ToLower) Then
                            lstSysList.Items.Add(curItem)
                        End If
                    End If
                End If
            Next
            lstSysList.EndUpdate()
        Else
            lstSysList.BeginUpdate()
            lstSysList.Items.Clear()
            If Len(doingCat) >= 7 AndAlso doingCat.Substring(0, 7) = "catany:" Then
                jklm = InStr(1, doingCat, ":")
                ' This uses the same colon offset as CreateFields: Substring starts two characters
                ' past the colon, so "catany: a" gives "a".
                secondstr = doingCat.Substring(jklm + 1)
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If

                    If CatAny(curItem.TagItem("cat"), secondstr) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
            ElseIf Len(doingCat) >= 7 AndAlso doingCat.Substring(0, 7) = "catall:" Then
                jklm = InStr(1, doingCat, ":")
                secondstr = doingCat.Substring(jklm + 1)
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If

                    If CatAll(curItem.TagItem("cat"), secondstr) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
            ElseIf Len(doingCat) >= 8 AndAlso doingCat.Substring(0, 8) = "catnone:" Then
                jklm = InStr(1, doingCat, ":")
                secondstr = doingCat.Substring(jklm + 1)
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If

                    If CatNone(curItem.TagItem("cat"), secondstr) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
                ' next 3 items are xany, xall xnone. All do not include the child cats.
            ElseIf Len(doingCat) >= 8 AndAlso doingCat.Substring(0, 8) = "catxany:" Then
                ' The x modes add an item only when the matching non-x test fails.
                jklm = InStr(1, doingCat, ":")
                secondstr = doingCat.Substring(jklm + 1)
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If

                    If Not CatAny(curItem.TagItem("cat"), secondstr) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
            ElseIf Len(doingCat) >= 8 AndAlso doingCat.Substring(0, 8) = "catxall:" Then
                jklm = InStr(1, doingCat, ":")
                secondstr = doingCat.Substring(jklm + 1)
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If

                    If Not CatAll(curItem.TagItem("cat"), secondstr) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
            ElseIf Len(doingCat) >= 9 AndAlso doingCat.Substring(0, 9) = "catxnone:" Then
                jklm = InStr(1, doingCat, ":")
                secondstr = doingCat.Substring(jklm + 1)
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If

                    If Not CatNone(curItem.TagItem("cat"), secondstr) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
            Else
                For jj = 1 To MyListItems.Count
                    curItem = MyListItems.OrderedItem(jj)
                    If curItem.TagItem("invisible") <> "" Then
                        Continue For
                    End If
                    If FilterText = "" Then
                        ' don't need to filter by text so continue
                    ElseIf Not curItem.FullNameTL.ToLower.Contains(FilterText.ToLower) Then
                        Continue For
                    End If
                    If InCat(doingCat, curItem.TagItem("cat")) Then
                        lstSysList.Items.Add(curItem)
                    End If
                Next
            End If
            lstSysList.EndUpdate()
        End If

        ' The header names the character's library by ShortName when a character is loaded.
        cat = "Library " & LongListName
        If MyCharacter IsNot Nothing Then
            cat = "Library (" & MyCharacter.Library.ShortName & ") " & LongListName
        End If
        ' A PaintEventArgs built on the label's own Graphics lets the header routine draw outside
        ' a Paint event. The Graphics from CreateGraphics belongs to the caller, so it is disposed
        ' right after drawing.
        Dim Fakee As New PaintEventArgs(lblLibraryItems.CreateGraphics, New Rectangle(lblLibraryItems.Location, lblLibraryItems.Size))
        DrawLibraryHeaderLabel(MyCurrentListType, cat, 0, SysHeaderColLefts, SysColWidths, _
                SysSubHeads, LineHeight, ellipsisWidth, MySysColorProfile, lblLibraryItems, Fakee, False)
        Fakee.Graphics.Dispose()
        UpdateNoShowCats(DoNotRebuildNoShowCatListBox)
        pnlNoShowCats.Enabled = True
    End Sub

    ''' <summary>
    ''' Reloads lstCharList from Fields and lays out the rows. Each RefField gets the list's client
    ''' width and a Top equal to the summed heights above it; for example, heights 16, 32 and 16
    ''' give tops 0, 16 and 48. RefreshCharList relies on these offsets for invalidation.
    ''' </summary>
    Private Sub UpdateCharList()
        Dim rf As RefField
        Dim curTrait As GCATrait
        Dim thisTop As Integer
        Dim j As Integer
        Dim oldScrollPos As Integer
        Dim SelectAdding As Boolean = False
        Dim FirstSelected As Integer
        Dim lowestadder As Integer

        oldScrollPos = lstCharList.TopIndex
        thisTop = 0

        ' 9999999 is a sentinel meaning no newly added trait was found.
        FirstSelected = 9999999
        lowestadder = FirstSelected

        ' With no saved selection, rows whose trait has IsAdding set are selected and the flag is
        ' cleared, so each addition is highlighted once. Otherwise the saved selection is matched
        ' by CollectionKey and the old scroll position is restored.
        If SelectedItems.Count = 0 Then
            SelectAdding = True
        End If

        lstCharList.BeginUpdate()
        lstCharList.Items.Clear()
        For j = 0 To Fields.Count - 1
            lstCharList.Items.Add(Fields(j))
            rf = CType(Fields(j), RefField)
            ' Rows take the current client width so the drawing code lays out columns against the
            ' visible area.
            rf.Width = lstCharList.ClientSize.Width
            rf.Top = thisTop
            rf.Bottom = rf.Top + rf.Height
            thisTop = thisTop + rf.Height
            If SelectAdding Then
                curTrait = CType(Fields(j).data, GCATrait)
                If curTrait.IsAdding Then
                    curTrait.IsAdding = False
                    lstCharList.SetSelected(j, True)
                    If lowestadder > j Then
                        lowestadder = j
                    End If
                End If
            Else
                If SelectedItems.Contains(CStr(Fields(j).Data.CollectionKey)) Then
                    lstCharList.SetSelected(j, True)
                End If
            End If
        Next
        lstCharList.EndUpdate()
        If Not SelectAdding Then
            lstCharList.TopIndex = oldScrollPos
        End If
        Dim curitemBounds As Rectangle
        ' If the first added row lies below the visible area, the list scrolls down by one row.
        If lowestadder < FirstSelected Then
            curitemBounds = lstCharList.GetItemRectangle(lowestadder)
            If curitemBounds.Top > lstCharList.ClientRectangle.Height - curitemBounds.Height Then
                lstCharList.TopIndex = lstCharList.TopIndex + 1
            End If
        End If

        ' and now the header
        Dim Fakee As New PaintEventArgs(lblCharacterItems.CreateGraphics, New Rectangle(lblCharacterItems.Location, lblCharacterItems.Size))
        DrawHeaderLabel(MyCharacter, MyCurrentListType, "Character " & LongListName, CharSortCol, CharColLefts, _
                CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, lblCharacterItems, Fakee, False)
        Fakee.Graphics.Dispose()

        ' Character info is refreshed only after additions; a restored selection leaves it
        ' untouched.
        If SelectAdding Then
            ShowCharacterInfo()
        End If
    End Sub
    ''' <summary>
    ''' Repaints rows in place instead of reloading the list. Only dirty traits are remeasured. If
    ''' any row height changes, every Top below it is stale, so ReBuildCharItems(True) is called.
    ''' </summary>
    Public Sub RefreshCharList()
        ' this will simply refresh the characterlist
        Dim curField As RefField
        Dim curItem As GCATrait
        Dim j As Integer
        Dim needsReBuild As Boolean = False
        Dim g As Graphics
        Dim e As System.Windows.Forms.MeasureItemEventArgs
        Dim thisTop As Integer
        Dim curScroll As String

        g = lstCharList.CreateGraphics
        thisTop = 0
        If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
            ' Field Tops are offsets from the first row, so subtracting the top visible row's Top
            ' gives client coordinates for Invalidate.
            thisTop = CInt(Fields(lstCharList.TopIndex).Top)
        End If
        For j = 0 To Fields.Count - 1
            curField = CType(Fields(j), RefField)
            curItem = CType(curField.Data, GCATrait)
            ' With ShowMeDirty on, rows that were touched but are clean are also repainted.
            If EngineConfig.ShowMeDirty And
                    Not curItem.Dirty AndAlso curItem.Touched Then
                lstCharList.Invalidate(New Rectangle(0, curField.Top - thisTop, lstCharList.Width, curField.Bottom - curField.Top))
            End If
            If Not curItem.Dirty Then
                Continue For
            End If

            ' The MeasureItemEventArgs is built by hand so the list's own measuring routine can be
            ' reused outside a MeasureItem event.
            e = New System.Windows.Forms.MeasureItemEventArgs(g, j)
            e.ItemHeight = MeasureCharacterListBoxField(MyCurrentListType, curField, CharColLefts, _
                    CharColWidths, lstCharList, e)
            If e.ItemHeight <> curField.Height Then
                curField.Height = e.ItemHeight
                needsReBuild = True
            End If
            lstCharList.Invalidate(New Rectangle(0, curField.Top - thisTop, lstCharList.Width, curField.Bottom - curField.Top))
        Next
        g.Dispose()
        If needsReBuild Then
            Call ReBuildCharItems(True)
        End If

        ' no matter what will set this
        Dim fakee As New PaintEventArgs(lblCharacterItems.CreateGraphics, New Rectangle(lblCharacterItems.Location, lblCharacterItems.Size))
        DrawHeaderLabel(MyCharacter, MyCurrentListType, "Character " & LongListName, CharSortCol, CharColLefts, _
                CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, lblCharacterItems, fakee, False)
        fakee.Graphics.Dispose()
        ShowCharacterInfo()

        ' When the list is sorted by a value an edit can change, the selected traits get IsAdding,
        ' the flag UpdateCharList reads when no selection is saved. The list is then rebuilt so
        ' the new order shows, and the method returns early.
        curScroll = UIConfig.OrderBy(MyCurrentListType).ToLower
        If curScroll <> "" Then
            Select Case MyCurrentListType

                Case 2, 3, 4, 5, 6, 7, 8, 12
                    If curScroll.Contains("level") OrElse
                            curScroll.Contains("points") Then
                        For Each curItem In SelectedItems
                            curItem.IsAdding = True
                        Next
                        Call ReBuildCharItems(True)
                        Exit Sub
                    End If
                Case 9, 10
                    If curScroll.Contains("level") OrElse
                            curScroll.Contains("points") Then
                        For Each curItem In SelectedItems
                            curItem.IsAdding = True
                        Next
                        Call ReBuildCharItems(True)
                        Exit Sub
                    End If
                ' List type 11 checks count, cost or weight instead of level or points.
                Case 11
                    If curScroll.Contains("count") OrElse
                        curScroll.Contains("cost") OrElse
                        curScroll.Contains("weight") Then

                        For Each curItem In SelectedItems
                            curItem.IsAdding = True
                        Next

                        Call ReBuildCharItems(True)
                        Exit Sub
                    End If

            End Select
        End If

    End Sub

End Class
