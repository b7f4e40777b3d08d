''' <summary>
''' Builds the group names and grouped trait lists that let one trait type of a character be shown
''' grouped by category or by a tag value. Callers set Character, ItemType and the filtering flags,
''' then call BuildGroupedTraits, and read ValuesToGroupBy, GroupedTraits and GroupingOptions until
''' the next build. The build merges the character's grouping options with any override and orders
''' the trait list. It then fills groups through one of four paths: category, tag list, single tag
''' value or ungrouped. The empty name "" holds traits outside every chosen value. GetTrait,
''' ValidTrait and ItemCanBeField supply the index lookup and filtering that all paths share.
''' </summary>
<Serializable()>
Public Class GroupedTraitListBuilder

  ''' <summary>
  ''' Selects which of the character's trait lists the build reads and whose saved grouping options
  ''' it copies; values outside 0 to 12 make the build return with empty results.
  ''' </summary>
  Dim MyItemType As TraitTypes = TraitTypes.Other

  Dim MyChar As GCACharacter
  Dim MyTraits As SortedTraitCollection
  Dim MyGroupOptions As TraitListGroupingOptions
  ''' <summary>
  ''' Set by BuildGroupedTraits when a custom OrderBy is applied, so that GetTrait reads traits in
  ''' that order instead of the default or user order.
  ''' </summary>
  Dim DoingOrderBy As Boolean = False
  ''' <summary>
  ''' Group names in display order; each name is both item and key, so lookups by name work and
  ''' duplicates must be checked before Add.
  ''' </summary>
  Dim MyValuesToGroupBy As Collection
  ''' <summary>
  ''' Maps each group name to a Collection of traits keyed by CollectionKey; after a build the keys
  ''' match ValuesToGroupBy case-insensitively.
  ''' </summary>
  Dim MyGroupedTraits As Dictionary(Of String, Collection)

  ''' <summary>
  ''' Sort expression handed to the trait list's OrderBy; when empty and the type is Stats, the
  ''' build orders by "mainwin+#" instead.
  ''' </summary>
  Public Property OrderBy() As String = ""


  Public Property ShowHiddenTraits As Boolean = False
  Public Property IncludeAllAttributes As Boolean = False
  Public Property ShowComponents As Boolean = False

  Public Property ItemType As TraitTypes
    Get
      Return MyItemType
    End Get
    Set(value As TraitTypes)
      MyItemType = value
    End Set
  End Property

  Public Property Character As GCACharacter
    Get
      Return MyChar
    End Get
    Set(value As GCACharacter)
      MyChar = value
    End Set
  End Property
  ''' <summary>
  ''' Holds the options merged by the latest build: the character's saved options for the item type
  ''' first, then any override copied over them.
  ''' </summary>
  Public ReadOnly Property GroupingOptions As TraitListGroupingOptions
    Get
      Return MyGroupOptions
    End Get
  End Property

  ''' <summary>
  ''' Returns the trait at a 1-based position. A custom order and the Stats type both read the
  ''' ordered view. Otherwise the character's AllowUserTraitOrdering flag chooses direct (user)
  ''' order over the default indexed item. The flag arrives as a parameter, so each caller states
  ''' which order it used.
  ''' </summary>
  Private Function GetTrait(curTrait As Integer, Byval DoingOrderBy As Boolean) As GCATrait
    If DoingOrderBy Then
      Return MyTraits.OrderedItem(curTrait)
    Else
      If MyItemType = TraitTypes.Stats Then
        Return MyTraits.OrderedItem(curTrait)
      Else
        If MyChar.AllowUserTraitOrdering Then
          Return MyTraits.DirectItem(curTrait)
        Else
          Return MyTraits.Item(curTrait)
        End If
      End If
    End If
  End Function
  ''' <summary>
  ''' Rejects traits tagged hide unless ShowHiddenTraits is on. For Stats it also requires a mainwin
  ''' tag unless IncludeAllAttributes is set; other types pass once past the hide check.
  ''' </summary>
  Private Function ValidTrait(curItem As GCATrait) As Boolean
    If curItem.TagItem("hide") <> "" Then
      If Not ShowHiddenTraits Then Return False
    End If
    Select Case ItemType
      Case TraitTypes.Stats
        If IncludeAllAttributes Then
          Return True
        Else
          If curItem.TagItem("mainwin") = "" Then Return False
        End If
    End Select
    Return True
  End Function

  ''' <summary>
  ''' A trait is listed only at top level: it must pass ValidTrait and have no parent key, so child
  ''' traits never get their own entry in any group.
  ''' </summary>
  Private Function ItemCanBeField(ByVal curItem As GCATrait) As Boolean
    If Not ValidTrait(curItem) Then Return False
    If curItem.ParentKey <> "" Then Return False

    ' With ShowComponents on, a trait whose keep tag names a trait of this same type is left out;
    ' the "k" prefix forms the key looked up in the character's Items.
    If ShowComponents Then
      If curItem.TagItem("keep") <> "" Then
        Dim AgainsttypeKey As String = "k" & curItem.TagItem("keep")
        If MyChar.Items(AgainsttypeKey).ItemType = ItemType Then
          Return False
        End If
      End If
    End If
    Return True
  End Function

  Public Function ValuesToGroupBy() As Collection
    Return MyValuesToGroupBy
  End Function
  Public Function GroupedTraits() As Dictionary(Of String, Collection)
    Return MyGroupedTraits
  End Function


  ''' <summary>
  ''' Rebuilds both results from scratch on each call. ReplacementList groups a given trait list
  ''' instead of the character's own. OverrideGroupingOptions is copied after the saved options, so
  ''' its settings take precedence. The chosen list is reordered in place before grouping.
  ''' </summary>
  Public Sub BuildGroupedTraits(Optional ReplacementList As SortedTraitCollection = Nothing, Optional OverrideGroupingOptions As TraitListGroupingOptions = Nothing)
    MyValuesToGroupBy = New Collection
    ' OrdinalIgnoreCase lets MyGroupedTraits(GroupName) find a group whose name differs only in
    ' case from the text used to create it.
    MyGroupedTraits = New Dictionary(Of String, Collection)(StringComparer.OrdinalIgnoreCase)

    ' These exits come before options are merged, so GroupingOptions keeps whatever the previous
    ' build left.
    If MyItemType > 12 Then Exit Sub
    If MyItemType < 0 Then Exit Sub

    MyGroupOptions = New TraitListGroupingOptions

    If MyChar.TraitGrouping(MyItemType) IsNot Nothing Then
      MyChar.TraitGrouping(MyItemType).CopyTo(MyGroupOptions)
    End If
    If OverrideGroupingOptions IsNot Nothing Then
      OverrideGroupingOptions.CopyTo(MyGroupOptions)
    End If

    If ReplacementList Is Nothing Then
      MyTraits = MyChar.ItemsByType(MyItemType)
    Else
      MyTraits = ReplacementList
    End If

    '===================== CHECK FOR AND PREPARE ANY GROUPING
    Dim GroupedTraits As Collection
    Dim CurTraitItem As GCATrait
    Dim curTrait As Integer
    Dim traitInGroup As String
    Dim DoingCat As Boolean = False
    Dim DoingTag As Boolean = False
    Dim UseChoicesList As Boolean
    Dim SpecifiedChoicesList As String
    Dim FoundList As Boolean
    Dim TraitTag As String = ""
    Dim GroupsAtEndOfValues As Boolean
    Dim GroupName As String

    Dim LookForOtherValues As Boolean
    Dim OtherValuesCollection As Collection

    DoingOrderBy = False
    ' Stats with no explicit OrderBy fall back to the mainwin ordering; DoingOrderBy stays False
    ' here, yet GetTrait still reads Stats from the ordered view.
    If (ItemType = TraitTypes.Stats) AndAlso (OrderBy = "") Then
      MyTraits.OrderBy("mainwin+#")
      MyTraits.OrderItems()
    Else
      If OrderBy <> "" Then
        MyTraits.OrderBy(OrderBy)
        DoingOrderBy = True
      End If
      MyTraits.OrderItems()
    End If


    DoingCat = False
    DoingTag = False
    UseChoicesList = False
    SpecifiedChoicesList = ""
    FoundList = False
    TraitTag = ""
    GroupsAtEndOfValues = False
    ' Only category and tag grouping are acted on; any other grouping type leaves both flags False
    ' and falls through to the single ungrouped list at the end.
    With MyGroupOptions

      If .GroupingType = TraitGroupingType.ByCategory Then
        DoingCat = True
        If .SpecifiedValuesOnly Then
          UseChoicesList = True
          SpecifiedChoicesList = .SpecifiedValuesList
          If .GroupsAtEnd Then GroupsAtEndOfValues = True
        End If
      End If
      If .GroupingType = TraitGroupingType.ByTag Then
        DoingTag = True
        If .SpecifiedValuesOnly Then
          UseChoicesList = True
          SpecifiedChoicesList = .SpecifiedValuesList

          If .GroupsAtEnd Then GroupsAtEndOfValues = True
        End If
      End If
    End With

    ' Category grouping: one group per character category of this item type, limited to the
    ' specified values when SpecifiedValuesOnly is set, plus a "" group added afterwards.
    If DoingCat Then
      LookForOtherValues = False
      For Each curCat As Category In MyChar.Cats
        If curCat.ItemType = MyItemType Then

          If UseChoicesList Then
            If InCat(curCat.Name, SpecifiedChoicesList) Then

              MyValuesToGroupBy.Add(curCat.Name, curCat.Name)
              GroupedTraits = New Collection
              MyGroupedTraits.Add(curCat.Name, GroupedTraits)
            End If

          Else

            MyValuesToGroupBy.Add(curCat.Name, curCat.Name)
            GroupedTraits = New Collection
            MyGroupedTraits.Add(curCat.Name, GroupedTraits)
          End If


        End If
      Next


      If Not MyValuesToGroupBy.Contains("") Then

        MyValuesToGroupBy.Add("", "")
        GroupedTraits = New Collection
        MyGroupedTraits.Add("", GroupedTraits)
      End If

      For curTrait = 1 To MyTraits.Count
        CurTraitItem = GetTrait(curTrait, DoingOrderBy)

        If ItemCanBeField(CurTraitItem) Then

          traitInGroup = CurTraitItem.TagItem("cat")

          ' A trait can land in several groups when its cat tag matches several names. With a
          ' choices list, each name it fails to match sends it to "". Example: choices "Combat",
          ' trait cat "Social": it fails "Combat", goes to "", and stays there.
          For Each GroupName In MyValuesToGroupBy
          If InCat(GroupName, traitInGroup) Then
            GroupedTraits = MyGroupedTraits(GroupName)
            ' Collection.Add throws on a duplicate key, so each add checks CollectionKey first;
            ' this also keeps a trait once per group when several names send it to "".
            If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
              GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
            End If

          ElseIf UseChoicesList Then
            GroupedTraits = MyGroupedTraits("")
            If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
              GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
            End If
          End If
          Next
        End If
      Next


      ' Removes from "" every trait already placed in a named group, leaving "" with only the
      ' traits that matched none of the specified values.
      If UseChoicesList Then
        OtherValuesCollection = MyGroupedTraits("")

          For Each GroupName In MyValuesToGroupBy
            If GroupName <> "" Then
            GroupedTraits = MyGroupedTraits(GroupName)
            For Each CurTraitItem In GroupedTraits
              If OtherValuesCollection.Contains(CurTraitItem.CollectionKey) Then
                OtherValuesCollection.Remove(CurTraitItem.CollectionKey)
              End If
            Next
          End If
          Next


      End If
      End If

    ' The tag named in the options is trimmed and lowercased before it is used to read each
    ' trait's tag.
    If DoingTag Then
      TraitTag = MyGroupOptions.SpecifiedTag.Trim.ToLower
      FoundList = False
      ' List mode: a trait's tag may hold comma-separated values, and each value becomes its own
      ' group; the first pass collects names, the second places traits.
      If MyGroupOptions.TreatAsList Then
        Dim TraitArray(0) As String
        ' Only names are gathered here, so trait order does not matter; the placement pass below
        ' reads traits through GetTrait.
        For Each CurTraitItem In MyTraits
          If ItemCanBeField(CurTraitItem) Then
            traitInGroup = CurTraitItem.TagItem(TraitTag)
            If traitInGroup <> "" Then
              TraitArray = ParseArray(traitInGroup, ",", ParserMatch.None)
              For Each EachTrait As String In TraitArray
                If EachTrait <> "" Then
                  If UseChoicesList Then
                    If InCat(EachTrait, SpecifiedChoicesList) Then
                      If Not MyValuesToGroupBy.Contains(EachTrait) Then
                        MyValuesToGroupBy.Add(EachTrait, EachTrait)
                        GroupedTraits = New Collection
                        MyGroupedTraits.Add(EachTrait, GroupedTraits)
                      End If
                    End If
                  Else
                    If Not MyValuesToGroupBy.Contains(EachTrait) Then
                      MyValuesToGroupBy.Add(EachTrait, EachTrait)
                      GroupedTraits = New Collection
                      MyGroupedTraits.Add(EachTrait, GroupedTraits)
                    End If
                  End If
                End If
              Next
              End If
          End If
        Next
        If Not MyValuesToGroupBy.Contains("") Then

          MyValuesToGroupBy.Add("", "")
          GroupedTraits = New Collection
          MyGroupedTraits.Add("", GroupedTraits)

        End If
        ' Rebuilds the names in the order SortedStringCollection yields them, "" included.
        Dim nv As New SortedStringCollection
        For Each v As String In MyValuesToGroupBy
          nv.Add(v, v)
        Next
        MyValuesToGroupBy = New Collection
        For Each g As String In nv
          MyValuesToGroupBy.Add(g, g)
        Next

        For curTrait = 1 To MyTraits.Count
          CurTraitItem = GetTrait(curTrait, DoingOrderBy)


          If ItemCanBeField(CurTraitItem) Then

            traitInGroup = CurTraitItem.TagItem(TraitTag)
            For Each GroupName In MyValuesToGroupBy
            If InCat(GroupName, traitInGroup) Then
              GroupedTraits = MyGroupedTraits(GroupName)
              If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
                GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
              End If

            ElseIf UseChoicesList Then
              GroupedTraits = MyGroupedTraits("")
              If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
                GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
              End If
            End If
            Next

          End If
        Next

        If UseChoicesList Then
          OtherValuesCollection = MyGroupedTraits("")

          For Each GroupName In MyValuesToGroupBy
            If GroupName <> "" Then
              GroupedTraits = MyGroupedTraits(GroupName)
              For Each CurTraitItem In GroupedTraits
                If OtherValuesCollection.Contains(CurTraitItem.CollectionKey) Then
                  OtherValuesCollection.Remove(CurTraitItem.CollectionKey)
                End If
              Next
            End If
          Next


        End If
        FoundList = True
      End If

      ' Single-value mode: the whole tag text is one group name, and groups are created as traits
      ' are met. LookForOtherValues starts True and turns False at the first non-numeric name,
      ' which decides numeric or text sorting at the end.
      If Not FoundList Then
        LookForOtherValues = True

        ' An empty tag name switches tag grouping off, so the ungrouped path below lists every
        ' trait under "".
        If TraitTag = "" Then
          DoingTag = False
        Else

          For curTrait = 1 To MyTraits.Count
            CurTraitItem = GetTrait(curTrait, DoingOrderBy)

            If ItemCanBeField(CurTraitItem) Then
              traitInGroup = CurTraitItem.TagItem(TraitTag)
              If UseChoicesList Then
                ' A trait whose value is not among the specified choices goes under "" instead of
                ' its own value; since "" is not numeric, any such trait also forces text sorting.
                If InCatStripContainers(traitInGroup, SpecifiedChoicesList) Then
                  If MyValuesToGroupBy.Contains(traitInGroup) Then

                    GroupedTraits = MyGroupedTraits(traitInGroup)
                    If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
                      GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
                    End If
                  Else
                    GroupedTraits = New Collection
                    GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
                    MyGroupedTraits.Add(traitInGroup, GroupedTraits)

                    MyValuesToGroupBy.Add(traitInGroup, traitInGroup)
                    If Not IsNumeric(traitInGroup) Then LookForOtherValues = False
                  End If
                Else
                  traitInGroup = ""
                  If MyValuesToGroupBy.Contains(traitInGroup) Then

                    GroupedTraits = MyGroupedTraits(traitInGroup)
                    If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
                      GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
                    End If
                  Else
                    GroupedTraits = New Collection
                    GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
                    MyGroupedTraits.Add(traitInGroup, GroupedTraits)

                    MyValuesToGroupBy.Add(traitInGroup, traitInGroup)
                    If Not IsNumeric(traitInGroup) Then LookForOtherValues = False
                  End If

                End If
              Else
                If MyValuesToGroupBy.Contains(traitInGroup) Then
                  GroupedTraits = MyGroupedTraits(traitInGroup)
                  If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
                    GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
                  End If
                Else
                  GroupedTraits = New Collection
                  GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
                  MyGroupedTraits.Add(traitInGroup, GroupedTraits)

                  MyValuesToGroupBy.Add(traitInGroup, traitInGroup)
                  If Not IsNumeric(traitInGroup) Then LookForOtherValues = False
                End If
              End If


            End If
          Next

          ' Here "" exists only if some trait fell outside the choices, hence the extra
          ' ContainsKey check.
          If UseChoicesList AndAlso MyGroupedTraits.ContainsKey("") Then
            OtherValuesCollection = MyGroupedTraits("")

            For Each GroupName In MyValuesToGroupBy
              If GroupName <> "" Then
                GroupedTraits = MyGroupedTraits(GroupName)
                For Each CurTraitItem In GroupedTraits
                  If OtherValuesCollection.Contains(CurTraitItem.CollectionKey) Then
                    OtherValuesCollection.Remove(CurTraitItem.CollectionKey)
                  End If
                Next
              End If
            Next
          End If

          ' All names are numeric here, so they sort by number: "10", "2", "2.5" become 2, 2.5,
          ' 10, where text order puts "10" first. Each name converts to Double on assignment; the
          ' Collection is 1-based, hence the +1.
          If LookForOtherValues Then
            Dim AllNumericValues(MyValuesToGroupBy.Count - 1) As Double
            For curTrait = 0 To UBound(AllNumericValues)
              AllNumericValues(curTrait) = MyValuesToGroupBy(curTrait + 1)
            Next
            SortDoubleArray(AllNumericValues)
            Dim OldValues As Collection = MyValuesToGroupBy
            MyValuesToGroupBy = New Collection
            For curTrait = 0 To UBound(AllNumericValues)
              ' Group names keep their original text, placed in the numbers' sorted order.
              For Each v As String In OldValues
                ' When two names share a number, such as "2" and "2.0", both are added at that
                ' number's first slot; Contains stops the repeated slot from adding them again.
                If CDbl(v) = AllNumericValues(curTrait) AndAlso Not MyValuesToGroupBy.Contains(v) Then
                  MyValuesToGroupBy.Add(v, v)
                End If
              Next
            Next


          Else
            ' Names that are not all numeric are sorted as text by SortedStringCollection.
            Dim ns As New SortedStringCollection
            For Each v As String In MyValuesToGroupBy
              ns.Add(v, v)
            Next
            MyValuesToGroupBy = New Collection
            For Each g As String In ns
              MyValuesToGroupBy.Add(g, g)
            Next

          End If


        End If
      End If
    End If


    ' With no category or tag grouping, every listable trait goes into a single "" group created
    ' at the first qualifying trait; an empty or fully filtered list leaves both results empty.
    If Not DoingCat Then
      If Not DoingTag Then
        For curTrait = 1 To MyTraits.Count
          CurTraitItem = GetTrait(curTrait, DoingOrderBy)

          If ItemCanBeField(CurTraitItem) Then
            If MyValuesToGroupBy.Count = 0 Then
              MyValuesToGroupBy.Add("", "")
              GroupedTraits = New Collection
              MyGroupedTraits.Add("", GroupedTraits)
            Else
              If MyValuesToGroupBy.Contains("") Then
                GroupedTraits = MyGroupedTraits("")
              Else
                MyValuesToGroupBy.Add("", "")
                GroupedTraits = New Collection
                MyGroupedTraits.Add("", GroupedTraits)
              End If
            End If
            If Not GroupedTraits.Contains(CurTraitItem.CollectionKey) Then
              GroupedTraits.Add(CurTraitItem, CurTraitItem.CollectionKey)
            End If
          End If
        Next
      End If
    End If

  End Sub
  ''' <summary>
  ''' Gives the accessors empty results before any build; this dictionary uses default
  ''' case-sensitive keys until BuildGroupedTraits replaces it.
  ''' </summary>
  Public Sub New()
    MyValuesToGroupBy = New Collection
    MyGroupedTraits = New Dictionary(Of String, Collection)

  End Sub
End Class
