''' <summary>
''' Keeps SortedTraitCollection objects in a 1-based VB Collection under required string keys, and
''' lets callers index them by position or key or walk them with For Each through the Collection's
''' own enumerator. Each Item, Add and Remove call resets ErrorCode to 0 and sets it on failure: 1
''' for a duplicate key on Add, 5 for a missing key, and 9 for a position outside 1..Count.
''' </summary>
<Serializable()> _
Public Class TraitsByTypeCollection
    Implements System.Collections.IEnumerable

    Private pItems As Collection
    Private pError As Integer

    Public ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As SortedTraitCollection
        Get
            pError = 0
            If Index > pItems.Count OrElse Index < 1 Then
                pError = 9
                ' An out-of-range position returns Nothing rather than throwing.
                Exit Property
            End If
            Item = pItems(Index)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As SortedTraitCollection
        Get
            pError = 0
            If pItems.Contains(Index) Then
                Item = pItems(Index)
                Exit Property
            Else
                pError = 5
                Exit Property
            End If
        End Get
    End Property

    Public Sub Add(ByVal newItem As SortedTraitCollection, ByVal Key As String)
        pError = 0
        ' A duplicate key leaves the stored collection in place, and the new one is not added.
        If pItems.Contains(Key) Then
            pError = 1
            Exit Sub
        Else
            Try
                pItems.Add(newItem, Key)
            Catch ex As Exception
                ' Other failures are reported by message box and Notify, then swallowed with
                ' ErrorCode still 0.
                MsgBox("TraitsByTypeCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                Notify("TraitsByTypeCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
                Exit Sub
            End Try
        End If
    End Sub

    Public Function Count() As Integer
        Dim CollectionCount As Integer
        CollectionCount = pItems.Count
        Return CollectionCount
    End Function

    Public Sub Remove(ByVal Index As String)
        pError = 0
        If pItems.Contains(Index) Then
            pItems.Remove(Index)
        Else
            pError = 5
            Exit Sub
        End If
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        pError = 0
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9
            Exit Sub
        Else
            pItems.Remove(Index)
        End If
    End Sub

    Public Function Contains(ByVal CollectionKey As String) As Boolean
        Contains = (pItems.Contains(CollectionKey))
    End Function

    Public Sub New()
        ' Clear creates the Collection, so it must run before any other member is used.
        Clear()
    End Sub

    Public Sub Clear()
        pItems = New Collection
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return pItems.GetEnumerator
    End Function

End Class
