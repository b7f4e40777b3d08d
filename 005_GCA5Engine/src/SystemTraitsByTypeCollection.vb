' Stores SortedSystemTraitCollection objects in a Visual Basic Collection that can be reached by
' 1-based position or by string key. Instead of throwing, the lookup, Add and Remove members clear
' pError on entry and set it when a request cannot be met, so a caller reads ErrorCode right after
' the call it wants to check. Count, Contains and enumeration leave pError as it was.
Imports VB6 = Microsoft.VisualBasic

<System.Serializable()> Public Class SystemTraitsByTypeCollection
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Keys are matched by the Visual Basic Collection, which ignores letter case, so "Melee" and
    ''' "melee" address the same entry.
    ''' </summary>
    Private pItems As VB6.Collection
    Private pError As Integer
    Public ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing and sets error code 9 when Index is outside 1 to Count; on an empty
    ''' collection every index fails.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As SortedSystemTraitCollection
        Get
            pError = 0

            If Index > pItems.Count OrElse Index < 1 Then
                pError = 9
                Return Nothing
            End If

            Return pItems.Item(Index)

        End Get
    End Property
    ''' <summary>
    ''' A missing key returns Nothing with error code 5 rather than letting the Collection throw.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As String) As SortedSystemTraitCollection
        Get
            pError = 0

            If pItems.Contains(Index) Then
                Return pItems.Item(Index)
            Else
                pError = 5
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' A duplicate key sets error code 1 and keeps the existing entry; a failure inside the
    ''' underlying Add is shown to the user and sent through Notify instead of being rethrown.
    ''' </summary>
    Public Sub Add(ByVal newItem As SortedSystemTraitCollection, ByVal Key As String)

        pError = 0

        If pItems.Contains(Key) Then
            pError = 1
        Else
            Try
                pItems.Add(newItem, Key)
            Catch ex As System.Exception
                MsgBox("SystemTraitsByTypeCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                Notify("SystemTraitsByTypeCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)

            End Try
        End If

    End Sub
    Public Function Count() As Integer

        Count = pItems.Count

    End Function
    ''' <summary>
    ''' A missing key sets error code 5 and removes nothing.
    ''' </summary>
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
        End If

        pItems.Remove(Index)

    End Sub

    Function Contains(ByVal CollectionKey As String) As Boolean

        Return pItems.Contains(CollectionKey)

    End Function

    ''' <summary>
    ''' pItems has no initializer, so the collection only exists once Clear has run; Clear also
    ''' empties the store later by replacing the collection.
    ''' </summary>
    Public Sub New()
        Clear()
    End Sub
    Public Sub Clear()
        pItems = New VB6.Collection
    End Sub
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return pItems.GetEnumerator()
    End Function
End Class
