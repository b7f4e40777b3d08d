' Keeps three kinds of items in keyed collections that stay sorted as items are added, and reports
' failures through an ErrorCode value rather than by raising: 0 for success, 1 for a duplicate
' key, 5 for an unknown key or other lookup failure, and 9 for a position out of range.
' SortedSystemTraitCollection stores traits in a keyed Collection in arrival order and keeps a
' separate list of their keys sorted by name, then name extension, then item type. It can also
' build a second, tag-driven order: call OrderBy to set the sort keys, then OrderItems to build
' the order, then OrderedItem to read it. The two tag-reference collections have no separate list;
' each item is inserted straight into the Collection at the position found by a binary search on
' name and then group or status, so their numeric indexes and enumeration follow that order.
Option Explicit On

Imports GCA5Engine.modTools

<Serializable()> Public Class SortedSystemTraitCollection
    Implements IEnumerable
    ''' <summary>
    ''' Contains the List of variables in no particular order
    ''' </summary>
    ''' <remarks></remarks>
    Private pItems As New Collection
    ''' <summary>
    ''' pTag, pAscending and pAsNumeric are parallel arrays read at slots 1 to pNumTags, with slot 0
    ''' unused; each slot holds one sort key's tag name, its direction, and whether its values
    ''' compare as numbers.
    ''' </summary>
    Private pTag(1) As String
    Private pAscending(1) As Boolean
    Private pAsNumeric(1) As Boolean
    Private pNumTags As Integer = 1
    ''' <summary>
    ''' Contains the array of Items sorted according to the OrderBy call
    ''' </summary>
    ''' <remarks></remarks>
    Private OrderedItemIndexes(0) As Integer

    Private pError As Integer

    ''' <summary>
    ''' Keys of every item in pItems, sorted by lowercase name, then lowercase name extension, then
    ''' item type. Slot i here is what public index i+1 refers to. Add and both Remove overloads
    ''' change this list together with pItems so the two keep the same size.
    ''' </summary>
    Private CurSortOrder As New ArrayList

#Region "Enhanced Collection Class - Item Collection Management Functions"
    ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    ''' <summary>
    ''' Turns the 1-based public index into a zero-based slot of CurSortOrder and fetches by the key
    ''' stored there, so index 1 is the first item in name order, not the first item added.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As SystemTrait
        Get
            pError = 0
            'Either this index is too big or it is too small
            If (Index > pItems.Count OrElse Index < 1) Then
                pError = 9
                Item = Nothing
                Exit Property
            End If
            Item = DirectCast(pItems.Item(CurSortOrder(Index - 1)), SystemTrait)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As String) As SystemTrait
        Get
            pError = 0

            ' ArrayList.IndexOf compares strings exactly, so after this lowercasing the lookup
            ' finds an item only if its CollectionKey was stored in lower case, even though pItems
            ' itself matches keys in any case.
            Index = Index.ToLower
            'Check if the key is valid
            Dim KeyIndex As Integer = CurSortOrder.IndexOf(Index)
            If KeyIndex < 0 Then
                pError = 5
                Item = Nothing
                Exit Property
            End If
            Return DirectCast(pItems.Item(Index), SystemTrait)
        End Get
    End Property

    ''' <summary>
    ''' Records the new key at its sorted slot in CurSortOrder, while pItems keeps the item at its
    ''' end. Collection keys compare without regard to case, so a key that is already present in any
    ''' case leaves both stores unchanged and sets ErrorCode 1.
    ''' </summary>
    Public Sub Add(ByVal newItem As SystemTrait)
        pError = 0
        Dim pos As Integer
        If CurSortOrder.Count = 0 Then
            pos = 0
        Else
            pos = CollectionPosition(newItem)
        End If

        If pItems.Contains(newItem.CollectionKey) Then
            pError = 1
            Exit Sub
        End If

        Try
            ' The item is stored before its key is inserted, so if this Add throws, nothing is
            ' inserted and the two stores stay aligned; the failure is shown in a message box
            ' instead of being raised.
            pItems.Add(newItem, newItem.CollectionKey)
            CurSortOrder.Insert(pos, newItem.CollectionKey)
        Catch e As Exception
            MsgBox("SortedSystemTraitCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Binary search over the zero-based CurSortOrder that returns the slot for insertion. For
    ''' example, with [apple, cherry], adding banana gives low 0, high 1, mid 0; banana is after
    ''' apple, so low becomes 1; at mid 1 banana is before cherry, so high becomes 0; the loop stops
    ''' with high 0 and returns 1. When an item with equal name, extension and type is found, the
    ''' slot just after it is returned.
    ''' </summary>
    Private Function CollectionPosition(ByVal newItem As SystemTrait) As Integer

        Dim itemLow As Integer = 0
        Dim itemHigh As Integer = CurSortOrder.Count - 1
        Dim itemComp As Integer
        Dim compResult As Integer
        Dim targetName As String = newItem.Name.ToLower()
        Dim targetNameExt As String = newItem.NameExt.ToLower()
        Dim targetItemType As Integer = newItem.ItemType
        Dim ThisTrait As SystemTrait
        Dim objNameExt, objName As String
        Dim objItemType As Integer

        If itemHigh < itemLow Then
            Return 0
        End If

        While True
            itemComp = (itemLow + itemHigh) \ 2
            If itemHigh < itemLow Then
                compResult = itemHigh
                Exit While
            End If
            ThisTrait = DirectCast(pItems.Item(CurSortOrder(itemComp)), SystemTrait)
            ' The target was lowercased above; here it is compared with the trait's own stored
            ' lowercase name and extension.
            objName = ThisTrait.LCaseName
            objNameExt = ThisTrait.LCaseNameExt
            objItemType = ThisTrait.ItemType
            If targetName > objName Then
                itemLow = itemComp + 1
            ElseIf targetName < objName Then
                itemHigh = itemComp - 1
            ElseIf targetNameExt > objNameExt Then
                itemLow = itemComp + 1
            ElseIf targetNameExt < objNameExt Then
                itemHigh = itemComp - 1
            ElseIf targetItemType > objItemType Then
                itemLow = itemComp + 1
            ElseIf targetItemType < objItemType Then
                itemHigh = itemComp - 1
            Else
                compResult = itemComp
                Exit While
            End If
        End While
        Return compResult + 1
    End Function
    Public Function Count() As Integer
        Count = pItems.Count
    End Function

    Public Sub Remove(ByVal Index As String)

        pError = 0

        ' Uses the same exact-match rule as Item(String): only a key stored in lower case is
        ' found.
        Index = Index.ToLower
        'Check if the key is valid
        Dim KeyIndex As Integer = CurSortOrder.IndexOf(Index)
        If KeyIndex < 0 Then
            pError = 5
            Exit Sub
        End If

        CurSortOrder.RemoveAt(KeyIndex)
        pItems.Remove(Index)

    End Sub

    Public Sub Remove(ByVal Index As Integer)

        pError = 0

        'Either this index is too big or it is too small
        If (Index > pItems.Count OrElse Index < 1) Then
            pError = 9
            Exit Sub
        End If
        ' The key is read from CurSortOrder and used to delete from pItems before the slot is
        ' dropped, because removing the slot first would shift the list and lose the key.
        pItems.Remove(CurSortOrder(Index - 1).ToString)
        CurSortOrder.RemoveAt(Index - 1)
    End Sub

    ''' <summary>
    ''' Parses a comma-separated list of tag specs, each lowercased and optionally ending in a
    ''' marker. "+", "$" and "+$" mean ascending text; "-" and "-$" mean descending text; "#" and
    ''' "+#" mean ascending numeric; "-#" means descending numeric. ReDim resets the flag arrays to
    ''' False, so a tag with no marker sorts as descending text. Each test cuts the tag at the first
    ''' match, so "cost-#,name+" gives "cost" descending numeric, then "name" ascending text. A tag
    ''' name that itself contains -, +, $ or # is cut at that character.
    ''' </summary>
    Public Sub OrderBy(ByVal TagOrderFormat As String)
        Dim Comma As Integer
        Dim TagFormat(0) As String
        TagFormat = ParseArray(TagOrderFormat, ",", ParserMatch.None)
        ' The loop reads slots 1 through UBound, so whatever ParseArray places at index 0 is never
        ' used as a tag.
        pNumTags = UBound(TagFormat)
        ReDim pTag(pNumTags)
        ReDim pAscending(pNumTags)
        ReDim pAsNumeric(pNumTags)
        For index As Integer = 1 To pNumTags
            Dim Tag As String = TagFormat(index).ToLower
            Comma = InStr(1, Tag, "+$")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = True
                pAsNumeric(index) = False
            End If
            Comma = InStr(1, Tag, "-$")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = False
                pAsNumeric(index) = False
            End If
            Comma = InStr(1, Tag, "+#")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = True
                pAsNumeric(index) = True
            End If
            Comma = InStr(1, Tag, "-#")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = False
                pAsNumeric(index) = True
            End If
            Comma = InStr(1, Tag, "$")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = True
                pAsNumeric(index) = False
            End If
            Comma = InStr(1, Tag, "#")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = True
                pAsNumeric(index) = True
            End If
            Comma = InStr(1, Tag, "+")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = True
                pAsNumeric(index) = False
            End If
            Comma = InStr(1, Tag, "-")
            If Comma > 0 Then
                Tag = Left(Tag, Comma - 1)
                pAscending(index) = False
                pAsNumeric(index) = False
            End If
            pTag(index) = Tag
        Next
    End Sub

    ''' <summary>
    ''' Comb sort of OrderedItemIndexes using the keys set by OrderBy. The gap starts at the item
    ''' count and shrinks by a factor of 1.3 on each pass; for 10 items the gaps are 7, 5, 3, 2,
    ''' then 1. Passes at gap 1 repeat until one makes no swap. With zero or one item the inner loop
    ''' never runs and the first pass ends the sort.
    ''' </summary>
    Public Sub OrderItems()
        Dim A As Integer
        Dim B As Integer
        Dim J As Integer
        Dim Done As Boolean
        Dim Temp As Integer
        Dim CheckA As Double
        Dim CheckB As Double
        Dim AVal As String
        Dim BVal As String
        Dim Gap As Integer
        Dim ItemA As SystemTrait
        Dim ItemB As SystemTrait
        Dim ItemCount As Integer

        ' Starts from arrival order (1 to Count) on every call, so the result depends only on the
        ' current items and keys, not on any earlier sort.
        ReDim OrderedItemIndexes(0 To pItems.Count)
        For index As Integer = 1 To pItems.Count()
            OrderedItemIndexes(index) = index
        Next

        A = 1
        B = pItems.Count
        Gap = (B - A) + 1

        Do 'Starting with Start, compare each pair of items this many items apart in the list
            Gap = CInt(Int(Gap / 1.3))
            If Gap < 1 Then Gap = 1
            Done = True 'Until we find a reason to continue
            For J = A To B - Gap
                ItemCount = J + Gap
                ItemA = DirectCast(pItems.Item(OrderedItemIndexes(J)), SystemTrait)
                ItemB = DirectCast(pItems.Item(OrderedItemIndexes(ItemCount)), SystemTrait)
                ' Keys are compared in the order OrderBy listed them. The first key whose values
                ' differ decides, and Exit For stops there; equal values fall through to the next
                ' key; if every key is equal, the pair is not swapped.
                For Key As Integer = 1 To pNumTags
                    If pAscending(Key) Then 'ascending order
                        If pAsNumeric(Key) Then    'numeric ascending order
                            ' Val reads the leading number of the tag text, so text with no
                            ' leading number counts as 0 and ties with other such items.
                            CheckA = Val(ItemA.TagItem(pTag(Key)))
                            CheckB = Val(ItemB.TagItem(pTag(Key)))
                            If CheckA > CheckB Then   'need to switch positions
                                Temp = OrderedItemIndexes(J)
                                OrderedItemIndexes(J) = OrderedItemIndexes(ItemCount)
                                OrderedItemIndexes(ItemCount) = Temp
                                Done = False
                                Exit For
                            ElseIf CheckA <> CheckB Then
                                Exit For
                            End If
                        Else  'alphanumeric ascending order
                            ' Text values are compared after lowercasing, so letter case never
                            ' affects the order.
                            AVal = LCase(ItemA.TagItem(pTag(Key)))
                            BVal = LCase(ItemB.TagItem(pTag(Key)))
                            If AVal > BVal Then   'need to switch positions
                                Temp = OrderedItemIndexes(J)
                                OrderedItemIndexes(J) = OrderedItemIndexes(ItemCount)
                                OrderedItemIndexes(ItemCount) = Temp
                                Done = False
                                Exit For
                            ElseIf AVal <> BVal Then
                                Exit For
                            End If
                        End If
                    Else 'descending order
                        If pAsNumeric(Key) Then    'numeric descending order
                            CheckA = Val(ItemA.TagItem(pTag(Key)))
                            CheckB = Val(ItemB.TagItem(pTag(Key)))
                            If CheckA < CheckB Then   'need to switch positions
                                Temp = OrderedItemIndexes(J)
                                OrderedItemIndexes(J) = OrderedItemIndexes(ItemCount)
                                OrderedItemIndexes(ItemCount) = Temp
                                Done = False
                                Exit For
                            ElseIf CheckA <> CheckB Then
                                Exit For
                            End If
                        Else 'alphanumeric descending order
                            AVal = LCase(ItemA.TagItem(pTag(Key)))
                            BVal = LCase(ItemB.TagItem(pTag(Key)))
                            If AVal < BVal Then   'need to switch positions
                                Temp = OrderedItemIndexes(J)
                                OrderedItemIndexes(J) = OrderedItemIndexes(ItemCount)
                                OrderedItemIndexes(ItemCount) = Temp
                                Done = False
                                Exit For
                            ElseIf AVal <> BVal Then
                                Exit For
                            End If
                        End If
                    End If
                Next Key
            Next J

        Loop Until Done And Gap = 1
    End Sub

    ''' <summary>
    ''' Reads position Index (1 to Count) of the order built by the last OrderItems call. An index
    ''' outside the array gives ErrorCode 9, and any other failure gives ErrorCode 5; in both cases
    ''' the first item added to pItems is returned instead of Nothing.
    ''' </summary>
    Public Function OrderedItem(ByVal Index As Integer) As SystemTrait
        pError = 0
        Try
            OrderedItem = DirectCast(pItems.Item(OrderedItemIndexes(Index)), SystemTrait)
        Catch e As Exception
            Select Case Err.Number
                Case 9
                    pError = 9
                    OrderedItem = DirectCast(pItems.Item(1), SystemTrait)

                Case 5
                    pError = 5
                    OrderedItem = DirectCast(pItems.Item(1), SystemTrait)

                Case Else
                    pError = 5
                    OrderedItem = DirectCast(pItems.Item(1), SystemTrait)
            End Select
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Sets the default ordering to a single ascending text key on the "fullname" tag, with
    ''' pNumTags already 1, so OrderItems works even if OrderBy was never called.
    ''' </summary>
    Public Sub New()
        pTag(1) = "fullname"
        pAscending(1) = True
        pAsNumeric(1) = False
    End Sub
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Gives the enumerator both the item store and the name-sorted key list, rather than
        ' pItems' own enumerator.
        GetEnumerator = New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function

    Public Function Contains(ByVal CollectionKey As String) As Boolean
        ' Checks pItems directly, so unlike Item(String) and Remove(String) it uses the
        ' Collection's case-insensitive key match.
        Contains = pItems.Contains(CollectionKey)
    End Function

End Class

''' <summary>
''' The Collection itself stays in name-then-group order, so Item(Integer), Remove(Integer) and
''' enumeration all work by sorted position.
''' </summary>
<Serializable()> Public Class SortedTagRefCollection
    Implements IEnumerable
    ''' <summary>
    ''' Contains the List of variables in no particular order
    ''' </summary>
    ''' <remarks></remarks>
    Private pItems As New Collection


    Private pError As Integer

#Region "Enhanced Collection Class - Item Collection Management Functions"
    ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    ''' <summary>
    ''' The sorted position is found first; a key already present then sets ErrorCode 1 and nothing
    ''' is added. A position of 0 (empty collection) or one past the end appends; any other position
    ''' is passed as Before, so the item goes ahead of the item now at that position.
    ''' </summary>
    Public Sub Add(ByVal newItem As TagRefItem, Optional ByVal Key As String = "")

        pError = 0
        Dim pos As Integer
        If pItems.Count = 0 Then
            pos = 0
        Else
            pos = CollectionPosition(newItem)
        End If

        If pItems.Contains(Key) Then
            pError = 1
            Exit Sub
        End If

        Try
            If pos = 0 OrElse pos > pItems.Count Then
                pItems.Add(newItem, Key)
            Else
                pItems.Add(newItem, Key, pos)
            End If
        Catch e As Exception
            MsgBox("clsSortedTagRefCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 1-based binary search. CInt rounds halves to even, so the midpoint of 1 and 2 is 2 and of 2
    ''' and 3 is 2, always within low and high. With [alpha, gamma], adding beta goes mid 2 (beta
    ''' before gamma, high 1), then mid 1 (after alpha, low 2), then stops with high 1 and returns
    ''' 2. An item before all others gets 1, one after all gets Count+1, and an equal item gets the
    ''' position just after its match.
    ''' </summary>
    Private Function CollectionPosition(ByVal newItem As TagRefItem) As Integer

        Dim itemLow As Integer = 1
        Dim itemHigh As Integer = pItems.Count
        Dim itemComp As Integer
        Dim compResult As Integer
        Dim targetName As String = newItem.Name.ToLower()
        Dim targetGroup As Integer = CInt(newItem.Group)
        Dim objName As String
        Dim objGroup As Integer

        If itemHigh < itemLow Then
            Return 0
        End If

        While True
            itemComp = CInt((itemLow + itemHigh) / 2)
            If itemHigh < itemLow Then
                compResult = itemHigh
                Exit While
            End If
            ' Name and Group are read late-bound from the stored object; names are compared in
            ' lower case and groups as integers.
            objName = pItems.Item(itemComp).name.tolower
            objGroup = pItems.Item(itemComp).Group
            If targetName > objName Then
                itemLow = itemComp + 1
            ElseIf targetName < objName Then
                itemHigh = itemComp - 1
            ElseIf targetGroup > objGroup Then
                itemLow = itemComp + 1
            ElseIf targetGroup < objGroup Then
                itemHigh = itemComp - 1
            Else
                compResult = itemComp
                Exit While
            End If
        End While
        Return compResult + 1
    End Function
    Public Function Count() As Integer
        Count = pItems.Count
    End Function
    ''' <summary>
    ''' Looks up by key through Contains first, so a missing key returns Nothing with ErrorCode 5
    ''' instead of raising.
    ''' </summary>
    Public Function Item(ByVal Index As String) As TagRefItem
        pError = 0

        If pItems.Contains(Index) Then
            Item = DirectCast(pItems.Item(Index), TagRefItem)
            Exit Function
        End If

        pError = 5
        Item = Nothing
    End Function
    ''' <summary>
    ''' The index is a position in sorted order, because Add inserts each item at its sorted place.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As TagRefItem
        pError = 0

        'Either this index is too big or it is too small
        If (Index > pItems.Count OrElse Index < 1) Then
            pError = 9
            Item = Nothing
            Exit Function
        End If

        Item = DirectCast(pItems.Item(Index), TagRefItem)
    End Function

    Public Sub Remove(ByVal Index As String)

        pError = 0

        'Check if the key is valid
        If pItems.Contains(Index) Then
            pItems.Remove(Index)
        Else
            pError = 5
        End If
    End Sub

    ''' <summary>
    ''' Removing by sorted position moves every later item down one place.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)

        pError = 0

        'Either this index is too big or it is too small
        If (Index > pItems.Count OrElse Index < 1) Then
            pError = 9
            Exit Sub
        End If

        pItems.Remove(Index)
    End Sub
#End Region

    Public Sub New()
    End Sub
    Public Function Contains(ByVal Key As String) As Boolean
        Contains = pItems.Contains(Key)
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumerates the Collection directly, which yields items in name-then-group order.
        GetEnumerator = pItems.GetEnumerator()
    End Function

End Class

''' <summary>
''' Works the same way as SortedTagRefCollection, with Status in place of Group as the second sort
''' key.
''' </summary>
<Serializable()> Public Class SortedTargetTagCollection
    Implements IEnumerable
    ''' <summary>
    ''' Contains the List of variables in no particular order
    ''' </summary>
    ''' <remarks></remarks>
    Private pItems As New Collection


    Private pError As Integer

#Region "Enhanced Collection Class - Item Collection Management Functions"
    ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    Public Sub Add(ByVal newItem As TargetTagRefItem, Optional ByVal Key As String = "")

        pError = 0
        Dim pos As Integer
        If pItems.Count = 0 Then
            pos = 0
        Else
            pos = CollectionPosition(newItem)
        End If

        If pItems.Contains(Key) Then
            pError = 1
            Exit Sub
        End If

        Try
            If pos = 0 OrElse pos > pItems.Count Then
                pItems.Add(newItem, Key)
            Else
                pItems.Add(newItem, Key, pos)
            End If
        Catch e As Exception
            MsgBox("SortedTargetTagCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The same 1-based search, with Status breaking ties between equal names. For example, with
    ''' (x, 1) and (x, 3) at positions 1 and 2, adding (x, 2) goes mid 2 (2 below 3, high 1), then
    ''' mid 1 (2 above 1, low 2), then returns 2, between them.
    ''' </summary>
    Private Function CollectionPosition(ByVal newItem As TargetTagRefItem) As Integer

        Dim itemLow As Integer = 1
        Dim itemHigh As Integer = pItems.Count
        Dim itemComp As Integer
        Dim compResult As Integer
        Dim targetName As String = newItem.Name.ToLower()
        Dim targetStatus As Integer = newItem.Status
        Dim objName As String
        Dim objStatus As Integer

        If itemHigh < itemLow Then
            Return 0
        End If

        While True
            itemComp = CInt((itemLow + itemHigh) / 2)
            If itemHigh < itemLow Then
                compResult = itemHigh
                Exit While
            End If
            ' Name and status are read late-bound from the stored object.
            objName = pItems.Item(itemComp).name.tolower
            objStatus = pItems.Item(itemComp).status
            If targetName > objName Then
                itemLow = itemComp + 1
            ElseIf targetName < objName Then
                itemHigh = itemComp - 1
            ElseIf targetStatus > objStatus Then
                itemLow = itemComp + 1
            ElseIf targetStatus < objStatus Then
                itemHigh = itemComp - 1
            Else
                compResult = itemComp
                Exit While
            End If
        End While
        Return compResult + 1
    End Function
    Public Function Count() As Integer
        Count = pItems.Count
    End Function
    ''' <summary>
    ''' A missing key returns Nothing with ErrorCode 5 instead of raising.
    ''' </summary>
    Public Function Item(ByVal Index As String) As TargetTagRefItem
        pError = 0

        If pItems.Contains(Index) Then
            Item = DirectCast(pItems.Item(Index), TargetTagRefItem)
            Exit Function
        End If

        pError = 5
        Item = Nothing
    End Function
    Public Function Item(ByVal Index As Integer) As TargetTagRefItem
        pError = 0

        'Either this index is too big or it is too small
        If (Index > pItems.Count OrElse Index < 1) Then
            pError = 9
            Item = Nothing
            Exit Function
        End If

        Item = DirectCast(pItems.Item(Index), TargetTagRefItem)
    End Function

    Public Sub Remove(ByVal Index As String)

        pError = 0

        'Check if the key is valid
        If pItems.Contains(Index) Then
            pItems.Remove(Index)
        Else
            pError = 5
        End If
    End Sub

    ''' <summary>
    ''' Removing by sorted position moves every later item down one place.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)

        pError = 0

        'Either this index is too big or it is too small
        If (Index > pItems.Count OrElse Index < 1) Then
            pError = 9
            Exit Sub
        End If

        pItems.Remove(Index)
    End Sub
#End Region

    Public Sub New()
    End Sub
    Public Function Contains(ByVal Key As String) As Boolean
        Contains = pItems.Contains(Key)
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumerates the Collection directly, which yields items in name-then-status order.
        GetEnumerator = pItems.GetEnumerator()
    End Function

End Class
