''' <summary>
''' Keeps Category objects in a keyed Collection, with a parallel ArrayList of their keys that
''' records the sorted order: lowercase name first, then item type. Add finds the insertion point by
''' binary search and then updates the collection, the key order and a per-type tally together.
''' Remove undoes all three, so the three structures must always change in step. Access by position
''' is 1-based and goes through the key list, while access by key goes to the collection. Failures
''' are reported through ErrorCode rather than exceptions, and enumeration walks the live key list
''' in sorted order.
''' </summary>
<Serializable()> _
Public Class SortedCatCollection
    Implements System.Collections.IEnumerable

    Private pItems As New Collection
    ''' <summary>
    ''' 0 on success, 9 for a position out of range, 5 for an unknown key and 1 for a duplicate key.
    ''' It is reset at the start of each lookup, add or remove.
    ''' </summary>
    Private pError As Integer
    Private CurSortOrder As New ArrayList
    ''' <summary>
    ''' Counts per ItemType, indexed directly by the type value; TypeCount reports only types 1 to
    ''' 12.
    ''' </summary>
    Private pTypeCounts(12) As Long

    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property


    Default Public ReadOnly Property Item(ByVal Index As Integer) As Category
        Get

            'Returns the Value for Index where Index is the numerical order of the item
            ' or sets the error code and returns Nothing if index is invalid.
            pError = 0
            If Index > pItems.Count Or Index < 1 Then
                pError = 9
                Return Nothing
            Else
                ' Position 1 maps to the first key in the sort order.
                Return pItems.Item(CurSortOrder.Item(Index - 1))
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As Category
        Get
            'Returns the value for the item where index is the collection Key or sets the error code and returns Nothing.
            pError = 0
            ' Whether the key exists is checked with a linear search of the order list before the
            ' collection is read.
            Dim ItemNum As Integer = CurSortOrder.IndexOf(Index)
            If ItemNum < 0 Then
                pError = 5
                Return Nothing
            Else
                Return pItems.Item(Index)
            End If
        End Get
    End Property

    Public Sub Add(ByVal newItem As Category)
        'Adds an items to the collection in the proper sort order.
        pError = 0
        Dim NewPosition As Integer
        ' A blank or whitespace-only name is skipped silently, and ErrorCode stays 0.
        If newItem.Name.Trim = "" Then
            Exit Sub
        Else
            If CurSortOrder.Count = 0 Then
                NewPosition = 0
            Else
                NewPosition = CollectionPosition(newItem)
            End If
        End If
        ' The insertion position has already been computed, but nothing is inserted for a
        ' duplicate key, so all three structures stay unchanged.
        If pItems.Contains(newItem.CollectionKey) Then
            pError = 1
            Exit Sub
        End If
        Try
            pItems.Add(newItem, newItem.CollectionKey)
            CurSortOrder.Insert(NewPosition, newItem.CollectionKey)
            pTypeCounts(newItem.ItemType) += 1
        Catch ex As Exception
            MsgBox("clsSortedCatCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Runs a binary search over the sorted keys, comparing lowercase name first and ItemType
    ''' second. When the range empties, HighRange + 1 is the insertion index. For example, with
    ''' alpha, delta and gamma stored, inserting beta compares with delta and moves left, then
    ''' compares with alpha and moves right, and returns 1. An exact match on name and type returns
    ''' the slot just after the match.
    ''' </summary>
    Private Function CollectionPosition(ByVal newItem As Category) As Integer
        Dim curName As String
        Dim CurType As Integer
        Dim LowRange As Integer
        Dim HighRange As Integer
        LowRange = 0
        HighRange = CurSortOrder.Count - 1
        If HighRange < LowRange Then Return 0
        'Check Current Range
        Dim CurPos As Integer
        Dim CmpName As String = newItem.Name.ToLower
        Dim CmpType As Integer = newItem.ItemType
        Do While True
            CurPos = (LowRange + HighRange) / 2
            If HighRange < LowRange Then
                Return HighRange + 1
            Else
                curName = pItems.Item(CurSortOrder.Item(CurPos)).name.tolower
                CurType = pItems.Item(CurSortOrder.Item(CurPos)).ItemType
                If CmpName > curName Then
                    LowRange = CurPos + 1
                ElseIf CmpName < curName Then
                    HighRange = CurPos - 1
                ElseIf CmpType > CurType Then
                    LowRange = CurPos + 1
                ElseIf CmpType < CurType Then
                    HighRange = CurPos - 1
                Else
                    Exit Do
                End If
            End If
        Loop
        Return CurPos + 1
    End Function
    Public Function Count() As Integer
        Count = pItems.Count
    End Function

    Public Sub Remove(ByVal Index As Integer)
        'Removes an item from the collection or sets the error code if the index is not valid.
        pError = 0
        If Index > pItems.Count Or Index < 1 Then
            pError = 9
            Exit Sub
        Else
            ' The tally is lowered first, while the item can still be read from the collection.
            pTypeCounts(CType(pItems.Item(CurSortOrder.Item(Index - 1)), Category).ItemType) -= 1
            pItems.Remove(CurSortOrder.Item(Index - 1))
            CurSortOrder.RemoveAt(Index - 1)
        End If
    End Sub

    Public Sub Remove(ByVal Index As String)
        'Removes an item from the collection or sets the error code if the index is not valid.
        pError = 0
        Dim ItemNum As Integer = CurSortOrder.IndexOf(Index)
        If ItemNum < 0 Then
            pError = 5
            Exit Sub
        Else
            ' As with removal by position, the type is read before the item leaves the collection.
            pTypeCounts(CType(pItems.Item(Index), Category).ItemType) -= 1
            CurSortOrder.RemoveAt(ItemNum)
            pItems.Remove(Index)
        End If
    End Sub

    Public Sub New()

    End Sub
    Public Function Contains(ByVal CollectionKey As String) As Boolean
        Return pItems.Contains(CollectionKey)
    End Function
    ''' <summary>
    ''' Types outside 1 to 12 report 0 instead of being looked up in the array.
    ''' </summary>
    Public Function TypeCount(ByVal ItemType As Integer) As Integer
        If ItemType < 1 Then
            Return 0
        Else
            If ItemType > 12 Then
                Return 0
            Else
                Return pTypeCounts(ItemType)
            End If
        End If
    End Function
    ''' <summary>
    ''' The enumerator shares the same collection and key list, so adding or removing items during
    ''' enumeration changes what it returns.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function

End Class
