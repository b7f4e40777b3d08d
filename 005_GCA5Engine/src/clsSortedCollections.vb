''' <summary>
''' Items are stored in pItems by key, and CurSortOrder holds the same keys in sorted order, so
''' CurSortOrder(i) is the key of the item at position i + 1. Both lists must always be changed
''' together. The sort order is group, then name, then extension (all lowercased), then ItemType.
''' ErrorCode values: 1 = duplicate key, 5 = key not found, 9 = position out of range.
''' </summary>
<Serializable()>
Public Class SortedRefCollection
    Implements System.Collections.IEnumerable

    Private pItems As New Collection
    Private pError As Integer
    Private CurSortOrder As New ArrayList

    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property

    Public Sub Add(ByVal newItem As RefItem, Optional ByVal Key As String = "")
        'Adds new item in the correct point in the sorted collection
        Dim loc As Integer

        'Reset error value
        pError = 0

        'Determine position of new item in collection
        If CurSortOrder.Count = 0 Then
            loc = 0
        Else
            loc = CollectionPosition(newItem)
        End If

        If pItems.Contains(Key) Then
            pError = 1 '    Key already exists, cannot add item
        Else
            Try
                pItems.Add(newItem, Key)
                ' The key is inserted at loc so that CurSortOrder stays in sorted order.
                CurSortOrder.Insert(loc, Key)
            Catch ex As Exception
                ' Any failure other than a duplicate key is shown in a message box and leaves
                ' ErrorCode at 0.
                MsgBox("clsSortedRefCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            End Try
        End If
    End Sub

    Private Function CollectionPosition(ByVal newItem As RefItem) As Integer
        Dim iMin As Integer, iMax As Integer, iPos As Integer
        Dim name As String, group As String, nameext As String, type As Integer
        Dim curname As String, curgroup As String, curnameext As String, curtype As Integer

        'Finds where to place item in collection
        'If the file already exists, returns the position
        'If not, returns the required position

        iMin = 0
        iMax = CurSortOrder.Count - 1
        If iMax >= iMin Then
            name = newItem.Name.ToLower()
            nameext = newItem.NameExt.ToLower()
            group = newItem.Group.ToLower()
            type = newItem.ItemType
            Do
                ' "/" gives a Double, and assigning it to an Integer rounds half to even. For
                ' example, iMin 0 and iMax 3 give 1.5, which becomes 2. The result always stays
                ' between iMin and iMax.
                iPos = (iMin + iMax) / 2
                If iMax < iMin Then
                    ' Here iMax + 1 equals iMin, the first position whose entry sorts after
                    ' newItem.
                    Return iMax + 1
                Else
                    curname = pItems(CurSortOrder(iPos)).name.tolower()
                    curnameext = pItems(CurSortOrder(iPos)).nameext.tolower()
                    curtype = pItems(CurSortOrder(iPos)).ItemType
                    curgroup = pItems(CurSortOrder(iPos)).group.tolower()
                    ' These comparisons must follow the same order as ItemPosition, or positions
                    ' found there will not match where Add put the items.
                    If group > curgroup Then
                        iMin = iPos + 1
                    ElseIf group < curgroup Then
                        iMax = iPos - 1
                    Else
                        If name > curname Then
                            iMin = iPos + 1
                        ElseIf name < curname Then
                            iMax = iPos - 1
                        Else
                            If nameext > curnameext Then
                                iMin = iPos + 1
                            ElseIf nameext < curnameext Then
                                iMax = iPos - 1
                            Else
                                If type > curtype Then
                                    iMin = iPos + 1
                                ElseIf type < curtype Then
                                    iMax = iPos - 1
                                Else
                                    ' An equal entry is placed straight after the match found. The
                                    ' match may be anywhere in a run of equal entries, but the
                                    ' order stays sorted either way.
                                    Return iPos + 1
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
        End If
        ' This is reached only for an empty list, which Add already handles by using position 0.
        Return 0
    End Function

    Public Function Count() As Integer
        Count = pItems.Count
    End Function

    Public Overloads Function Item(ByVal Index As String) As RefItem
        'Returns the item with Key = Index

        'Reset error value
        pError = 0
        ' The lookup goes through CurSortOrder.IndexOf, an exact match on the stored key string. A
        ' missing key gives ErrorCode 5 and Nothing instead of an exception.
        Dim intLoc As Integer = CurSortOrder.IndexOf(Index)
        If intLoc < 0 Then
            pError = 5 '    Item does not exist
            Return Nothing
        Else
            Return pItems(Index)
        End If
    End Function

    Public Overloads Function Item(ByVal Index As Integer) As RefItem
        'Returns item as position Index in the collection
        pError = 0
        ' Positions are 1-based, from 1 to Count. Anything outside that range gives ErrorCode 9
        ' and Nothing.
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9 '    Invalid index
            Return Nothing
        Else
            Return pItems(CurSortOrder(Index - 1))
        End If
    End Function

    Public Overloads Sub Remove(ByVal Index As String)
        'Delete an item from the collection and its order in the sorted order
        pError = 0
        Dim intLoc As Integer = CurSortOrder.IndexOf(Index)
        If intLoc < 0 Then
            pError = 5 '    Item does not exist
        Else
            CurSortOrder.RemoveAt(intLoc)
            'Remove both items from each collection
            pItems.Remove(Index)
        End If
    End Sub

    Public Overloads Sub Remove(ByVal Index As Integer)
        'Remove item in position index from collection
        pError = 0
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9 '    Invalid index
        Else
            ' The key is read from CurSortOrder before its entry is removed on the next line.
            ' Swapping the two lines would remove the wrong item from pItems.
            pItems.Remove(CurSortOrder(Index - 1))
            CurSortOrder.RemoveAt(Index - 1)
        End If
    End Sub

    Public Sub New()
        'Initialise collections
    End Sub

    Public Function ItemPosition(ByVal newGroup As String, ByVal NewName As String, ByVal newExt As String, ByVal newType As Integer) As Long
        'Finds where the item is in the collection
        'If the item exists, returns its position (starts at 1)
        'If not, returns 0

        Dim loc As Long
        Dim name As String, ext As String, type As Integer, group As String
        Dim curname As String, curext As String, curtype As Integer, curgroup As String
        Dim iMin As Long, iMax As Long, iPos As Long


        iMin = 0
        iMax = CurSortOrder.Count - 1
        If iMax < iMin Then
            'Assume object is not in collection
            Return 0 'Not found
        End If

        newGroup = newGroup.ToLower
        NewName = NewName.ToLower
        newExt = newExt.ToLower

        Do
            ' The Double midpoint rounds half to even when it is stored in a Long, as in
            ' CollectionPosition.
            iPos = (iMin + iMax) / 2
            If iMax < iMin Then
                loc = -1
                Exit Do
            Else
                curgroup = pItems(CurSortOrder(iPos)).Group.ToLower
                curname = pItems(CurSortOrder(iPos)).Name.ToLower
                curext = pItems(CurSortOrder(iPos)).NameExt.ToLower
                curtype = pItems(CurSortOrder(iPos)).ItemType
                If newGroup > curgroup Then
                    iMin = iPos + 1
                ElseIf newGroup < curgroup Then
                    iMax = iPos - 1
                Else
                    If NewName > curname Then
                        iMin = iPos + 1
                    ElseIf NewName < curname Then
                        iMax = iPos - 1
                    Else
                        If newExt > curext Then
                            iMin = iPos + 1
                        ElseIf newExt < curext Then
                            iMax = iPos - 1
                        Else
                            If newType > curtype Then
                                iMin = iPos + 1
                            ElseIf newType < curtype Then
                                iMax = iPos - 1
                            Else
                                'Found it, return the position - 1
                                loc = iPos
                                Exit Do
                            End If
                        End If
                    End If
                End If
            End If
        Loop
        ' loc is -1 when the item is not found, so this returns 0 then and a 1-based position
        ' otherwise.
        Return loc + 1
    End Function

    Public Function ItemPositionNoExt(ByVal newGroup As String, ByVal NewName As String, ByVal newType As Integer) As Long
        'Finds where the item is in the collection
        'If the item exists, returns its position (starts at 1)
        'If not, returns 0

        Dim name As String, ext As String, type As Integer, group As String
        Dim curname As String, curext As String, curtype As Integer, curgroup As String
        Dim iMin As Long, iMax As Long, iLoc As Long, iPos As Long


        iMin = 0
        iMax = CurSortOrder.Count - 1
        If iMax < iMin Then
            'Assume object is not in collection
            Return 0 'Not found
        End If

        newGroup = newGroup.ToLower
        NewName = NewName.ToLower

        Do
            ' Neither the extension nor the type is compared in this search, since the list is
            ' ordered by extension before type. Group and name find the run of same-name entries,
            ' and the scan below picks the entry in it.
            iPos = (iMin + iMax) / 2
            If iMax < iMin Then
                iLoc = -1
                Exit Do
            Else
                curgroup = pItems(CurSortOrder(iPos)).Group.ToLower
                curname = pItems(CurSortOrder(iPos)).Name.ToLower
                curext = pItems(CurSortOrder(iPos)).NameExt.ToLower
                curtype = pItems(CurSortOrder(iPos)).ItemType
                If newGroup > curgroup Then
                    iMin = iPos + 1
                ElseIf newGroup < curgroup Then
                    iMax = iPos - 1
                Else
                    If NewName > curname Then
                        iMin = iPos + 1
                    ElseIf NewName < curname Then
                        iMax = iPos - 1
                    Else
                        'Found it, return the position - 1
                        iLoc = iPos
                        Exit Do
                    End If
                End If
            End If
        Loop

        'At this point, iPos will point to item in collection SortOrder() with same name,
        '   so need to check all items with same filename (including other extensions)
        If iLoc >= 0 Then
            'Now find all files with same name
            iPos = iLoc
            ' Walks back to the first of the adjacent entries with the same name, so the forward
            ' scan below starts at the beginning of that run.
            Do While iPos >= 0
                curname = pItems(CurSortOrder(iPos)).Name.ToLower
                curext = pItems(CurSortOrder(iPos)).NameExt.ToLower
                If NewName <> curname Then
                    Exit Do
                Else
                    iLoc = iPos
                End If
                iPos = iPos - 1
            Loop
        End If
        If iLoc >= 0 Then
            'Now have to find the file with correct extension, if it exists
            'Check for same name from top of collection
            iPos = iLoc
            iMax = CurSortOrder.Count - 1
            iLoc = -1
            For iPos = iPos To iMax
                curgroup = pItems(CurSortOrder(iPos)).Group.ToLower
                curname = pItems(CurSortOrder(iPos)).Name.ToLower
                curext = pItems(CurSortOrder(iPos)).NameExt.ToLower
                curtype = pItems(CurSortOrder(iPos)).ItemType
                ' Only an entry with an empty extension can be returned as the position.
                If curext = "" Then
                    'This is the position for any file with same name just before the extension
                    '   would be found
                    If newGroup = curgroup Then
                        If NewName = curname Then
                            ' A newType of 0 accepts an entry of any type.
                            If newType = curtype _
                            Or newType = 0 Then
                                'We have found a file with same name,
                                '   with no extension, then assume this is position to return
                                iLoc = iPos
                                Exit For
                            End If
                        End If
                    End If
                Else
                    'Have gone too far, AND HAVE GONE PAST NEXT POSITION
                    iLoc = -1
                End If
            Next
        End If
        ' Converts the zero-based index to the 1-based position used by Item and Remove.
        Return iLoc + 1
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function

End Class

''' <summary>
''' This uses the same scheme as SortedRefCollection, but it is sorted by the lowercased string
''' value, not by the key. CurSortOrder still holds the keys.
''' </summary>
<Serializable()>
Public Class SortedStringCollection
    Implements System.Collections.IEnumerable

    Private pItems As New Collection
    Private pError As Integer
    Private CurSortOrder As New ArrayList

    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property

    ''' <summary>
    ''' Index is 1-based, from 1 to Count. Anything outside that range gives ErrorCode 9 and
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            'Returns item as position Index in the collection
            pError = 0
            If Index > pItems.Count OrElse Index < 1 Then
                pError = 9 '    Invalid index
                Return Nothing
            Else
                Return CStr(pItems(CurSortOrder(Index - 1)))
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As String
        Get
            'Returns the item with Key = Index
            Dim intLoc As Integer

            'Reset error value
            pError = 0
            intLoc = CurSortOrder.IndexOf(Index)
            If intLoc < 0 Then
                pError = 5 '    Item does not exist
                Return Nothing
            Else
                Return CStr(pItems(Index))
            End If

        End Get
    End Property

    Public Sub Add(ByVal newItem As String, Optional ByVal Key As String = "")
        'Adds new item in the correct point in the sorted collection
        Dim loc As Integer

        'Reset error value
        pError = 0

        'Determine position of new item in collection
        If CurSortOrder.Count = 0 Then
            loc = 0
        Else
            loc = CollectionPosition(newItem)
        End If

        If pItems.Contains(Key) Then
            pError = 1 '    Key already exists, cannot add item
        Else
            Try
                pItems.Add(newItem, Key)
                CurSortOrder.Insert(loc, Key)
            Catch ex As Exception
                MsgBox("clsSortedStringCollection.Add: " & CStr(Err.Number) & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            End Try
        End If
    End Sub

    Private Function CollectionPosition(ByVal newItem As String) As Integer
        Dim iMin As Integer, iMax As Integer, iPos As Integer
        Dim curitem As String


        'Finds where to place item in collection
        'If the file already exists, returns the position
        'If not, returns the required position

        iMin = 0
        iMax = CurSortOrder.Count - 1
        If iMax >= iMin Then
            Do
                ' CInt rounds half to even. For example, iMin 2 and iMax 5 give 3.5, which becomes
                ' 4.
                iPos = CInt((iMin + iMax) / 2)
                If iMax < iMin Then
                    Return iMax + 1
                Else
                    curitem = pItems(CurSortOrder(iPos)).tolower
                    If newItem.ToLower > curitem Then
                        iMin = iPos + 1
                    ElseIf newItem.ToLower < curitem Then
                        iMax = iPos - 1
                    Else
                        ' An equal string goes straight after the matching one, so duplicate
                        ' values can be stored under different keys.
                        Return iPos + 1
                    End If
                End If
            Loop
        End If
        Return 0
    End Function

    Public Function Count() As Integer
        Count = pItems.Count
    End Function

    Public Overloads Sub Remove(ByVal Index As String)
        'Delete an item from the collection and its order in the sorted order
        Dim intLoc As Integer
        pError = 0
        intLoc = CurSortOrder.IndexOf(Index)
        If intLoc < 0 Then
            pError = 5 '    Item does not exist
        Else
            CurSortOrder.RemoveAt(intLoc)
            'Remove both items from each collection
            pItems.Remove(Index)
        End If
    End Sub

    Public Overloads Sub Remove(ByVal Index As Integer)
        'Remove item in position index from collection
        pError = 0
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9 '    Invalid index
        Else
            pItems.Remove(CurSortOrder(Index - 1))
            CurSortOrder.RemoveAt(Index - 1)
        End If
    End Sub

    Public Sub Clear()
        ' Both lists are replaced together so they stay in step. ErrorCode is not reset here.
        pItems = New Collection
        CurSortOrder = New ArrayList
    End Sub

    Public Sub New()
    End Sub

    Public Function Contains(ByVal CollectionKey As String) As Boolean
        ' This checks the key directly in pItems rather than searching CurSortOrder, and it does
        ' not set ErrorCode.
        Return pItems.Contains(CollectionKey)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function


End Class
