''' <summary>
''' Keeps three views of the same traits. pItems holds them by CollectionKey. CurSortOrder lists the
''' keys sorted by name, name extension and item type. OrderByOrder lists the keys in the order set
''' by OrderBy. Add and Remove must keep all three in step.
''' </summary>
<Serializable()>
Public Class SortedTraitCollection
    Implements IEnumerable
    Private pItems As Collection
    Private CurSortOrder As ArrayList
    Private pTag() As String
    Private pAscending() As Boolean
    Private pAsNumeric() As Boolean
    ''' <summary>
    ''' The tag arrays are used from index 1 to pNumTags; index 0 is never read.
    ''' </summary>
    Private pNumTags As Integer
    Private OrderByOrder As ArrayList
    Private OrderByCurrentTagOrderFormat As String
    Private pError As Integer

    ReadOnly Property ErrorCode As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal Index As Integer) As GCATrait
        Get
            pError = ErrorCodes.NoError
            If Index > pItems.Count Or Index < 1 Then
                pError = ErrorCodes.OutOfBounds
                Return Nothing
            Else
                ' Index is 1-based while CurSortOrder is 0-based, so position 1 reads
                ' CurSortOrder(0).
                Return pItems.Item(CurSortOrder(Index - 1))
            End If
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal Index As String) As GCATrait
        Get
            pError = ErrorCodes.NoError
            ' Presence is judged by a linear scan of the name-ordered key list.
            Dim Pos As Integer = CurSortOrder.IndexOf(Index)
            If Pos < 0 Then
                'The item was not found
                pError = ErrorCodes.ItemNotFound
                Return Nothing
            Else
                Return pItems.Item(Index)
            End If
        End Get
    End Property

    Sub Add(ByVal newItem As GCATrait)

        pError = ErrorCodes.NoError
        Dim Pos1 As Integer, Pos2 As Integer
        ' On an empty collection both key lists are empty, so both insert points are 0.
        If CurSortOrder.Count = 0 Then
            Pos1 = 0
            Pos2 = 0
        Else
            ' Positions are found before the new item is stored, so the searches never compare it
            ' with itself.
            Pos1 = CollectionPosition(newItem)
            Pos2 = OrderByPosition(newItem)
        End If

        ' A duplicate CollectionKey leaves all three lists unchanged and only sets
        ' ItemAlreadyPresent.
        If pItems.Contains(newItem.CollectionKey) Then
            pError = ErrorCodes.ItemAlreadyPresent
        Else
            Try
                pItems.Add(newItem, newItem.CollectionKey)
                ' Inserting at the searched positions keeps both key lists sorted without a full
                ' resort.
                CurSortOrder.Insert(Pos1, newItem.CollectionKey)
                OrderByOrder.Insert(Pos2, newItem.CollectionKey)
            Catch e As Exception
                MsgBox("SortedTraitCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
                Notify("SortedTraitCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.None)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Binary search over CurSortOrder for the insert point of newItem. It compares lower-cased
    ''' name, then lower-cased name extension, then item type. An item equal on all three goes right
    ''' after the match, e.g. a match at index 3 returns 4.
    ''' </summary>
    Private Function CollectionPosition(ByVal newItem As GCATrait) As Integer

        Dim Lo As Integer = 0
        Dim Hi As Integer = CurSortOrder.Count - 1
        If Hi < Lo Then Return 0
        Dim Mid As Integer
        Dim MidLcaseName As String, MidLcaseNameExt As String, MidItemType As Integer
        Dim LcaseName As String = newItem.Name.ToLower
        Dim LcaseNameExt As String = newItem.NameExt.ToLower
        Dim ItemType As Integer = CInt(newItem.ItemType)

        Do
            Mid = (Lo + Hi) / 2
            If Hi < Lo Then Exit Do
            With CType(pItems.Item(CurSortOrder.Item(Mid)), GCATrait)
                MidLcaseName = .LCaseName
                MidLcaseNameExt = .LCaseNameExt
                MidItemType = CInt(.ItemType)
            End With

            If LcaseName > MidLcaseName Then
                Lo = Mid + 1
            ElseIf LcaseName < MidLcaseName Then
                Hi = Mid - 1
            ElseIf LcaseNameExt > MidLcaseNameExt Then
                Lo = Mid + 1
            ElseIf LcaseNameExt < MidLcaseNameExt Then
                Hi = Mid - 1
            ElseIf ItemType > MidItemType Then
                Lo = Mid + 1
            ElseIf ItemType < MidItemType Then
                Hi = Mid - 1
            Else
                Return Mid + 1
            End If
        Loop

        ' When the loop ends, Hi + 1 is the first position whose item sorts after newItem.
        Return Hi + 1

    End Function

    Function Count() As Integer
        Count = pItems.Count
    End Function
    
    ''' <summary>
    ''' Both IndexOf overloads give the 1-based position in name order. They return 0 for an absent
    ''' key, because ArrayList.IndexOf returns -1.
    ''' </summary>
    Function IndexOf(ByVal Index As String) As Integer

        'This returns the index for the specified key.
        'It returns 0 if the value was not found
        If Index = "" Then
            Return 0
        Else
            Return CurSortOrder.IndexOf(Index) + 1
        End If

    End Function

    Function IndexOf(ByVal Trait As GCATrait) As Integer

        'This returns the index for the specified trait.
        'It returns 0 if the value was not found
        If Trait Is Nothing Then
            Return 0
        Else
            Return CurSortOrder.IndexOf(Trait.CollectionKey) + 1
        End If

    End Function

    ''' <summary>
    ''' Reads pItems by raw collection position. That follows insertion order and
    ''' DirectPositionChange, not the name order used by Item.
    ''' </summary>
    Function DirectItem(ByVal Index As Integer) As GCATrait

        pError = ErrorCodes.NoError
        If Index > pItems.Count Or Index < 1 Then
            pError = ErrorCodes.OutOfBounds
            Return Nothing
        Else
            Return pItems.Item(Index)
        End If

    End Function

    Sub DirectPositionChange(ByVal ItemToMove As GCATrait, _
                             ByVal ItemToBeAheadOf As GCATrait)

        'This routine directly moves the ItemToMove so that
        'it is BEFORE the ItemToBeAheadOf item.  It does not
        'change the sort-oder-by parameters, so when a
        'sort-by occurs the new order will be over-ridden.
        'also, it does not adjust the CurSortOrder list, so the
        'sorted order list may no longer be correct.  Use with
        'caution.

        If pItems.Count = 0 Then
            pError = ErrorCodes.ItemNotFound
            Exit Sub
        End If
        If Not pItems.Contains(ItemToBeAheadOf.CollectionKey) Then
            pError = ErrorCodes.ItemNotFound
            Exit Sub
        End If
        ' Removing first lets the item be re-added under the same key ahead of ItemToBeAheadOf. An
        ' item not yet present is simply inserted there.
        If pItems.Contains(ItemToMove.CollectionKey) Then _
        pItems.Remove(ItemToMove.CollectionKey)
        pItems.Add(ItemToMove, ItemToMove.CollectionKey, ItemToBeAheadOf.CollectionKey)

    End Sub

    Overloads Sub Remove(ByVal Index As Integer)

        pError = ErrorCodes.NoError
        If Index > pItems.Count Or Index < 1 Then
            pError = ErrorCodes.OutOfBounds
            Exit Sub
        End If

        ' The key is read before any list changes, since removing it from CurSortOrder shifts the
        ' positions.
        Dim Key As String = CurSortOrder(Index - 1).ToString
        If OrderByOrder.Count > 0 Then _
            If OrderByOrder.Contains(Key) Then OrderByOrder.Remove(Key)
        pItems.Remove(Key)
        CurSortOrder.RemoveAt(Index - 1)

    End Sub

    Overloads Sub Remove(ByVal Index As String)

        pError = ErrorCodes.NoError
        If CurSortOrder.Contains(Index) Then
            CurSortOrder.Remove(Index)
        Else
            'The item was not found
            pError = ErrorCodes.ItemNotFound
            Exit Sub
        End If
        ' OrderByOrder may be empty when no order format is set, so absence there is not an error.
        If OrderByOrder.Contains(Index) Then OrderByOrder.Remove(Index)
        pItems.Remove(Index)

    End Sub

    Function Contains(ByVal CollectionKey As String) As Boolean
        Contains = pItems.Contains(CollectionKey)
    End Function

    ''' <summary>
    ''' Format example: "name+$,points-#" sorts by the name tag as ascending text. Where names tie,
    ''' it sorts by the points tag as descending numbers.
    ''' </summary>
    Sub OrderBy(ByVal TagOrderFormat As String)
        'This sub adjusts the class such that the enumerator
        'returns the items in the desired order.  It does not
        'actually sort the collection or change CurSortOrder.
        'OrderByOrder is instead changed.  If the TagOrderFormat
        'is the same as the CurrentOrderByTagOrder, then
        'ths sub reameins nonoperational.

        If OrderByCurrentTagOrderFormat = TagOrderFormat Then Exit Sub
        ' The format is stored before parsing, so a second call with the same text returns at once
        ' without resorting.
        OrderByCurrentTagOrderFormat = TagOrderFormat
        If TagOrderFormat = "" Then
            OrderByOrder = New ArrayList
        End If

        'Push the tags and the assending and asnumeric flags onto the arrays
        'Format is:  "tag1{+$, -$, +#, -#, $, #, +, -, none}, tag2{+$, -$, +#, -#, $, #, +, -; none}, etc"
        Dim Tag() As String = ParseArray(TagOrderFormat, ",", ParserMatch.None)  'And you thought OOP was too complicated!  HAH!
        Dim I As Integer
        Dim S As String
        Dim J As Integer
        ' Elements are read from 1 to UBound(Tag), so element 0 of the parsed array is ignored.
        pNumTags = UBound(Tag)
        ReDim pTag(pNumTags)
        ReDim pAscending(pNumTags)
        ReDim pAsNumeric(pNumTags)

        For I = 1 To pNumTags
            S = Tag(I).ToLower
            ' The two-character suffixes are tested before the single "$", "#", "+" and "-". Each
            ' match cuts S before the suffix, so "+#" is not reread later as "#" or "+". For
            ' example "name+$" leaves "name", ascending, as text.
            J = InStr(1, S, "+$")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = True
                pAsNumeric(I) = False
            End If

            J = InStr(1, S, "-$")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = False
                pAsNumeric(I) = False
            End If

            J = InStr(1, S, "+#")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = True
                pAsNumeric(I) = True
            End If

            J = InStr(1, S, "-#")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = False
                pAsNumeric(I) = True
            End If

            J = InStr(1, S, "$")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = True
                pAsNumeric(I) = False
            End If

            J = InStr(1, S, "#")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = True
                pAsNumeric(I) = True
            End If

            J = InStr(1, S, "+")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = True
                pAsNumeric(I) = False
            End If

            J = InStr(1, S, "-")
            If J > 0 Then
                S = Left(S, J - 1)
                pAscending(I) = False
                pAsNumeric(I) = False
            End If

            ' What remains after the suffix is the tag name passed to TagItem.
            pTag(I) = S
        Next I

        'Now, resort the collection by TagOrder
        OrderItems()

    End Sub

    ''' <summary>
    ''' The gap starts at the item count and shrinks by a factor of 1.3 each pass, e.g. 10 items
    ''' give gaps 7, 5, 3, 2, 1. Passes at gap 1 repeat until one makes no swap.
    ''' </summary>
    Sub OrderItems()

        'Implements Shell Sort technique to renumber the Order array
        'Requires that pNumTags, arrays pTag(), pAsending(), and pAsNumeric()
        'are all properly set
        If OrderByCurrentTagOrderFormat = "" Then
            OrderByOrder = New ArrayList
            Exit Sub
        End If

        Dim I As Integer
        ' A count mismatch means the key list is empty or stale. It is then rebuilt from pItems in
        ' raw collection order before sorting.
        If OrderByOrder.Count <> pItems.Count Then
            OrderByOrder = New ArrayList
            For I = 1 To pItems.Count
                With CType(pItems.Item(I), GCATrait)
                    OrderByOrder.Add(.CollectionKey)
                End With
            Next I
        End If

        Dim Finished As Boolean
        Dim A As GCATrait
        Dim J As Integer
        Dim SngValue1 As Double, SngValue2 As Double
        Dim StrValue1 As String, StrValue2 As String
        ' With no items Last is -1, the inner loop never runs, and the first gap-1 pass ends the
        ' sort.
        Dim First As Integer = 0
        Dim Last As Integer = pItems.Count - 1
        Dim Inc As Integer
        Dim L As Integer = Last - First + 1
        Dim B As GCATrait
        Dim Swap As String
        Dim LowIndex As Integer, HighIndex As Integer

        Inc = L
        Do
            Inc = Int(Inc / 1.3)
            If Inc < 1 Then Inc = 1
            Finished = 0
            For I = First To (Last - Inc)
                LowIndex = I + Inc
                A = pItems.Item(OrderByOrder(I))       'remember that Index is always 1 more than ord - index
                B = pItems.Item(OrderByOrder(LowIndex))'   and our OrderByOrder array is based on Index
                J = 1
                ' Tags are compared in order. The next tag is consulted only when the current one
                ' ties, and a swap ends the tag loop for this pair.
                Do While J <= pNumTags
                    'For each tag...
                    If pAscending(J) Then
                        'In ascending order
                        If pAsNumeric(J) Then
                            ' Val reads the leading number of the tag text and gives 0 when there
                            ' is none, so non-numeric values sort as 0.
                            SngValue1 = Val(A.TagItem(pTag(J)))
                            SngValue2 = Val(B.TagItem(pTag(J)))
                            'Compare a and b using this tag
                            If SngValue1 > SngValue2 Then
                                'swap 'em and exit the tag loop
                                Swap = OrderByOrder(I).ToString
                                OrderByOrder(I) = OrderByOrder(LowIndex)
                                OrderByOrder(LowIndex) = Swap
                                Finished = 1
                                Exit Do
                            ElseIf SngValue1 = SngValue2 Then
                                J += 1
                            Else
                                Exit Do
                            End If
                        Else    'As string
                            ' Text comparison uses lower-cased values, so letter case never
                            ' changes the order.
                            StrValue1 = LCase(A.TagItem(pTag(J)))
                            StrValue2 = LCase(B.TagItem(pTag(J)))
                            'Compare a and b using this tag
                            If StrValue1 > StrValue2 Then
                                'swap 'em and exit the tag loop
                                Swap = OrderByOrder(I).ToString
                                OrderByOrder(I) = OrderByOrder(LowIndex)
                                OrderByOrder(LowIndex) = Swap
                                Finished = 1
                                Exit Do
                            ElseIf StrValue1 = StrValue2 Then
                                J += 1
                            Else
                                Exit Do
                            End If
                        End If
                    Else
                        'In descending order
                        If pAsNumeric(J) Then
                            SngValue1 = Val(A.TagItem(pTag(J)))
                            SngValue2 = Val(B.TagItem(pTag(J)))
                            'Compare a and b using this tag
                            If SngValue1 < SngValue2 Then
                                'swap 'em and exit the tag loop
                                Swap = OrderByOrder(I).ToString
                                OrderByOrder(I) = OrderByOrder(LowIndex)
                                OrderByOrder(LowIndex) = Swap
                                Finished = 1
                                Exit Do
                            ElseIf SngValue1 = SngValue2 Then
                                J += 1
                            Else
                                Exit Do
                            End If
                        Else    'As string
                            StrValue1 = LCase(A.TagItem(pTag(J)))
                            StrValue2 = LCase(B.TagItem(pTag(J)))
                            'Compare a and b using this tag
                            If StrValue1 < StrValue2 Then
                                'swap 'em and exit the tag loop
                                Swap = OrderByOrder(I).ToString
                                OrderByOrder(I) = OrderByOrder(LowIndex)
                                OrderByOrder(LowIndex) = Swap
                                Finished = 1
                                Exit Do
                            ElseIf StrValue1 = StrValue2 Then
                                J = J + 1
                            Else
                                Exit Do
                            End If
                        End If
                    End If  'Ascending
                Loop    'tag loop
            Next I
        Loop Until (Finished = 0) And (Inc = 1)

    End Sub

    ''' <summary>
    ''' Binary search over OrderByOrder for where newItem belongs under the current tags. It uses
    ''' the same ascending, descending, text and number rules as OrderItems.
    ''' </summary>
    Private Function OrderByPosition(ByVal newItem As GCATrait) As Integer

        'Used by the Add routine to determine where in the OrderBy collection
        'a new item should be inserted.
        If OrderByCurrentTagOrderFormat = "" Then Return 0 'No order by tag!

        Dim Mid As Integer
        Dim Lo As Integer = 0
        Dim Hi As Integer = OrderByOrder.Count - 1
        Dim SngValue1 As Double, SngValue2 As Double
        Dim StrValue1 As String, StrValue2 As String
        Dim Found As Integer

        If Hi < Lo Then Return 0

        Do
            Mid = (Lo + Hi) \ 2
            If Hi < Lo Then Exit Do
            With CType(pItems.Item(OrderByOrder.Item(Mid)), GCATrait)
                ' Every decided comparison leaves through Exit For, so Found ends above pNumTags
                ' only when every tag ties.
                For Found = 1 To pNumTags
                    'For each tag...
                    If pAscending(Found) Then
                        'If ascending order
                        If pAsNumeric(Found) Then
                            'In numeric order..
                            SngValue1 = Val(newItem.TagItem(pTag(Found)))
                            SngValue2 = Val(.TagItem(pTag(Found)))
                            If SngValue1 > SngValue2 Then
                                Lo = Mid + 1
                                Exit For
                            ElseIf SngValue1 < SngValue2 Then
                                Hi = Mid - 1
                                Exit For
                            End If
                        Else
                            'In string order
                            StrValue1 = LCase(newItem.TagItem(pTag(Found)))
                            StrValue2 = LCase(.TagItem(pTag(Found)))
                            If StrValue1 > StrValue2 Then
                                Lo = Mid + 1
                                Exit For
                            ElseIf StrValue1 < StrValue2 Then
                                Hi = Mid - 1
                                Exit For
                            End If
                        End If
                    Else
                        'in descending order
                        If pAsNumeric(Found) Then
                            'In numeric order..
                            SngValue1 = Val(newItem.TagItem(pTag(Found)))
                            SngValue2 = Val(.TagItem(pTag(Found)))
                            If SngValue1 < SngValue2 Then
                                Lo = Mid + 1
                                Exit For
                            ElseIf SngValue1 > SngValue2 Then
                                Hi = Mid - 1
                                Exit For
                            End If
                        Else
                            'In string order
                            StrValue1 = LCase(newItem.TagItem(pTag(Found)))
                            StrValue2 = LCase(.TagItem(pTag(Found)))
                            If StrValue1 < StrValue2 Then
                                Lo = Mid + 1
                                Exit For
                            ElseIf StrValue1 > StrValue2 Then
                                Hi = Mid - 1
                                Exit For
                            End If
                        End If
                    End If
                Next Found
            End With
            ' On a full tie the new item goes right after the equal one, e.g. a tie at index 2
            ' inserts at 3.
            If Found > pNumTags Then Return Mid + 1
            'if we get here, the item is equal to the one in the collection
            'we want to add the new item alphabetically after the last defined sort-by
            'tag in the sort order so that the now item does not appear randomly
            'in the collection, which would subsequently jiggle around with each click
            'of a page or browse button.
        Loop

        ' When the search ends, Hi + 1 is the first position whose item sorts after newItem.
        Return Hi + 1


    End Function

    ''' <summary>
    ''' Gives the item at a 1-based position in OrderBy order. With no format set, it falls back to
    ''' name order through Item.
    ''' </summary>
    Function OrderedItem(ByVal Index As Integer) As GCATrait

        pError = ErrorCodes.NoError
        If OrderByCurrentTagOrderFormat = "" Then
            Return Me.Item(Index)
        End If

        Try
            ' Any failure reading this position sets an error code and returns the first item in
            ' raw collection order instead of Nothing.
            OrderedItem = pItems.Item(OrderByOrder(Index - 1))
        Catch e As Exception
            Select Case Err.Number
                Case ErrorCodes.ItemNotFound
                    pError = ErrorCodes.ItemNotFound
                    Return pItems.Item(1)
                Case ErrorCodes.OutOfBounds
                    pError = ErrorCodes.OutOfBounds
                    Return pItems.Item(1)
                Case Else
                    Notify("SortedTraitCollection.OrderedItem: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.None)
                    pError = ErrorCodes.ItemNotFound
                    Return pItems.Item(1)
            End Select
        End Try

    End Function

    Public Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Resets to an empty collection with one default tag, "fullname", ascending as text. Because
    ''' the format is left empty, OrderItems does not sort until OrderBy sets one.
    ''' </summary>
    Public Sub Clear()

        pItems = New Collection
        CurSortOrder = New ArrayList
        ReDim pTag(1)
        ReDim pAscending(1)
        ReDim pAsNumeric(1)
        OrderByOrder = New ArrayList
        OrderByCurrentTagOrderFormat = ""
        pNumTags = 1
        pTag(1) = "fullname"
        pAscending(1) = True
        pAsNumeric(1) = False

    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' The enumerator is given the name-sorted key list, not OrderByOrder.
        Return New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function

End Class
