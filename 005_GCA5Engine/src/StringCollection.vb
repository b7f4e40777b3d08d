''' <summary>
''' Wraps a Collection of strings and offers 1-based index and key lookups, adds, removes and
''' enumeration. Each call first resets pError to NoError and, instead of throwing, sets it to
''' OutOfBounds, ItemNotFound or ItemAlreadyPresent on failure, so callers check ErrorCode right
''' after each call.
''' </summary>
<Serializable> _
Public Class StringCollection
    Implements IEnumerable

    Private pItems As Collection
    Private pError As Integer

    ReadOnly Property ErrorCode As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            pError = ErrorCodes.NoError
            ' Positions are 1-based, so 0 and anything above Count are rejected; with 3 items,
            ' Index 4 returns Nothing and sets OutOfBounds.
            If Index > pItems.Count Or Index < 1 Then
                pError = ErrorCodes.OutOfBounds
                Return Nothing
            Else
                Return pItems.Item(Index)
            End If
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal Index As String) As String
        Get
            pError = ErrorCodes.NoError
            If pItems.Contains(Index) Then
                Return pItems.Item(Index)
            Else
                pError = ErrorCodes.ItemNotFound
                Return Nothing
            End If
        End Get
    End Property

    Sub Add(ByVal newItem As String, _
            Optional ByVal Key As String = "")

        pError = ErrorCodes.NoError
        ' Only keyed adds are checked for duplicates; with an empty Key the string is stored
        ' without a key, so it is reachable by position but not by Contains or the string Item.
        If Key <> "" AndAlso pItems.Contains(Key) Then
            pError = ErrorCodes.ItemAlreadyPresent
        Else
            ' A failure inside Collection.Add is shown and logged, but pError stays NoError.
            Try
                If Key <> "" Then
                    pItems.Add(newItem, Key)
                Else
                    pItems.Add(newItem)
                End If
            Catch e As Exception
                MsgBox("StringCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
                Notify("StringCollection.Add: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.None)
            End Try
        End If

    End Sub

    Function Count() As Integer
        Count = pItems.Count
    End Function

    Overloads Sub Remove(ByVal Index As String)

        pError = ErrorCodes.NoError
        If pItems.Contains(Index) Then
            pItems.Remove(Index)
        Else
            pError = ErrorCodes.ItemNotFound
            Exit Sub
        End If

    End Sub


    Overloads Sub Remove(ByVal Index As Integer)

        pError = ErrorCodes.NoError
        If Index > pItems.Count Or Index < 1 Then
            pError = ErrorCodes.OutOfBounds
            Exit Sub
        End If
        ' Later items shift down one place, so a stored position goes stale after a removal.
        pItems.Remove(Index)

    End Sub

    Function Contains(ByVal Key As String) As Boolean
        Return pItems.Contains(Key)
    End Function

    Public Sub New()
        Clear()
    End Sub

    Public Sub Clear()

        ' A new Collection drops every item and key at once.
        pItems = New Collection

    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return pItems.GetEnumerator
    End Function

End Class
