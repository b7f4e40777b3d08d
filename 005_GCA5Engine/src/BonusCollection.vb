''' <summary>
''' Keyed, 1-based store of Bonus objects wrapping a Visual Basic Collection. Add uses each bonus's
''' CollectionKey as the key. Lookups and removals do not throw for a bad index or key; they return
''' Nothing or do nothing, and leave a status in ErrorCode for the caller to check straight
''' afterwards. Each call resets the code to 0 first, so only the most recent call's outcome is
''' kept.
''' </summary>
<System.Serializable()> Public Class BonusCollection
    Implements System.Collections.IEnumerable

#Region "Structures and variables"

    Private pItems As Collection
    Private pError As Integer 'Error code; 0 = no error, 1 = duplicate element, 5 = key not found, 9 = index out of range
#End Region 'Structures and variables

#Region "Properties (Get/Let/Set) and functions"
    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Bonus
        Get
            pError = 0
            ' Valid positions run from 1 to Count; 0 or Count+1 sets code 9.
            If Index > pItems.Count OrElse Index < 1 Then
                pError = 9
                Return Nothing
            End If
            Return CType(pItems.Item(Index), Bonus)
        End Get

    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As Bonus
        Get
            pError = 0
            If pItems.Contains(Index) Then
                Return CType(pItems.Item(Index), Bonus)
            End If
            pError = 5
            Return Nothing
        End Get

    End Property

    Public Sub Add(ByVal newItem As Bonus)
        pError = 0
        ' A duplicate key sets code 1 and leaves the existing entry in place, so the first bonus
        ' added under a key wins.
        If pItems.Contains(newItem.CollectionKey) Then
            pError = 1
            Exit Sub
        End If
        Try
            pItems.Add(newItem, newItem.CollectionKey)
        Catch ex As Exception
            MsgBox("BonusCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("BonusCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
        End Try

    End Sub

    Public Function Count() As Integer
        Return pItems.Count
    End Function

    Public Sub Remove(ByVal Index As String)
        pError = 0
        If pItems.Contains(Index) = True Then
            pItems.Remove(Index)
        Else
            pError = 5
            Exit Sub
        End If 'existence test
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        pError = 0
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9
            Exit Sub
        End If
        pItems.Remove(Index)
    End Sub
#End Region 'Properties (Get/Let/Set) and functions

    Public Function Contains(ByVal CollectionKey As String) As Boolean
        Return pItems.Contains(CollectionKey)
    End Function

    Public Sub New()
        Clear()
    End Sub

    Public Sub Clear()
        ' Replacing the whole Collection empties it; the constructor relies on this to create the
        ' store.
        pItems = New Collection
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return pItems.GetEnumerator
    End Function

End Class 'BonusCollection
