''' <summary>
''' Holds GCAModifier objects in a keyed Collection, with a parallel ArrayList of keys kept sorted
''' by lowercase Name, then NameExt, then Group. Callers may supply their own key, so the sort
''' position comes from the modifier's fields while lookups use the key. Add, both Remove overloads
''' and the indexers keep the two lists in step and report problems through ErrorCode. IndexOf
''' exposes a key's 1-based sorted position, and enumeration follows the live key order.
''' </summary>
<Serializable()> _
Public Class SortedModCollection
    Implements System.Collections.IEnumerable

    Private pItems As New Collection
    ''' <summary>
    ''' 0 on success, 9 for a bad position, 5 for an unknown key, 1 for a duplicate key, or the
    ''' runtime error number when an add throws.
    ''' </summary>
    Private pError As Integer
    Private CurSortOrder As New ArrayList

    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property


    Default Public ReadOnly Property Item(ByVal Index As Integer) As GCAModifier
        Get

            'Returns the Value for Index where Index is the numerical order of the item
            ' or sets the error code and returns Nothing if index is invalid.
            pError = 0
            If Index > pItems.Count Or Index < 1 Then
                pError = 9
                Return Nothing
            Else
                Return pItems.Item(CurSortOrder.Item(Index - 1))
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As GCAModifier
        Get
            'Returns the value for the item where index is the collection Key or sets the error code and returns Nothing.
            pError = 0
            Dim ItemNum As Integer = CurSortOrder.IndexOf(Index)
            If ItemNum < 0 Then
                pError = 5
                Return Nothing
            Else
                Return pItems.Item(Index)
            End If
        End Get
    End Property

    Public Sub Add(ByVal newItem As GCAModifier, ByVal Key As String)
        'Adds an items to the collection in the proper sort order.
        pError = 0
        Dim NewPosition As Integer
        If CurSortOrder.Count = 0 Then
            NewPosition = 0
        Else
            NewPosition = CollectionPosition(newItem)
        End If

        ' An empty Key falls back to the modifier's own CollectionKey. Any caller-chosen key is
        ' accepted as long as it is unique.
        If Key = "" Then
            Key = newItem.CollectionKey
        End If
        If pItems.Contains(Key) Then
            pError = 1
            Exit Sub
        End If
        Try
            pItems.Add(newItem, Key)
            CurSortOrder.Insert(NewPosition, Key)
        Catch ex As Exception
            pError = Err.Number
            ' If the collection add succeeded but the order insert failed, the item is taken out
            ' again so the collection and the key list agree.
            If pItems.Contains(Key) Then pItems.Remove(Key)
            MsgBox("clsSortedModCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same binary search as the category list, but with three levels of comparison and
    ''' integer division for the midpoint. For example, with a/x/g stored before b/x/g, inserting
    ''' a/y/g matches on name a, moves right because y is greater than x, then moves left at b, and
    ''' returns 1. A tie on all three fields inserts just after the match.
    ''' </summary>
    Private Function CollectionPosition(ByVal newItem As GCAModifier) As Integer
        Dim curName As String
        Dim CurNameExt As String
        Dim curTarget As String
        Dim LowRange As Integer
        Dim HighRange As Integer
        LowRange = 0
        HighRange = CurSortOrder.Count - 1
        If HighRange < LowRange Then Return 0
        'Check Current Range
        Dim CurPos As Integer
        Dim CmpName As String = newItem.Name.ToLower
        Dim CmpNameExt As String = newItem.NameExt.ToLower
        Dim cmpGroup As String = newItem.Group.ToLower
        Do While True
            CurPos = (LowRange + HighRange) \ 2
            If HighRange < LowRange Then
                Return HighRange + 1
            Else
                Dim CurrMod As GCAModifier = pItems.Item(CurSortOrder.Item(CurPos))
                curName = CurrMod.Name.ToLower
                CurNameExt = CurrMod.NameExt.ToLower
                curTarget = CurrMod.Group.ToLower
                If CmpName > curName Then
                    LowRange = CurPos + 1
                ElseIf CmpName < curName Then
                    HighRange = CurPos - 1
                ElseIf CmpNameExt > CurNameExt Then
                    LowRange = CurPos + 1
                ElseIf CmpNameExt < CurNameExt Then
                    HighRange = CurPos - 1
                ElseIf cmpGroup > curTarget Then
                    LowRange = CurPos + 1
                ElseIf cmpGroup < curTarget Then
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
    ''' <summary>
    ''' Returns the 1-based sorted position. An empty key gives 0, and an unknown key also gives 0,
    ''' because the list's IndexOf returns -1.
    ''' </summary>
    Public Function IndexOf(ByVal Key As String) As Integer
        If Key = "" Then
            Return 0
        Else
            Return CurSortOrder.IndexOf(Key) + 1
        End If
    End Function

    Public Sub Remove(ByVal Index As String)
        'Removes an item from the collection or sets the error code if the index is not valid.
        pError = 0
        Dim ItemNum As Integer = CurSortOrder.IndexOf(Index)
        If ItemNum < 0 Then
            pError = 5
            Exit Sub
        Else
            CurSortOrder.RemoveAt(ItemNum)
            pItems.Remove(Index)
        End If
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        'Removes an item from the collection or sets the error code if the index is not valid.
        pError = 0
        If Index > pItems.Count Or Index < 1 Then
            pError = 9
            Exit Sub
        End If
        ' The stored key is read before its order entry is removed, because RemoveAt shifts the
        ' later entries down.
        pItems.Remove(CurSortOrder.Item(Index - 1).ToString)
        CurSortOrder.RemoveAt(Index - 1)
    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The enumerator shares the live collection and key list.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function

End Class
