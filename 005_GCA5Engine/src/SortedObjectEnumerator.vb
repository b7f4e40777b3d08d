''' <summary>
''' Walks a keyed collection in the order given by a separate list of its keys, looking up each item
''' by key as it is reached. It holds references to both lists rather than copies and starts before
''' the first key. An IndexOutOfRangeException raised while reading Current is turned into an
''' InvalidOperationException.
''' </summary>
<Serializable()> _
Public Class SortedObjectEnumerator
    Implements System.Collections.IEnumerator


    Private pItems As Collection
    Private pOrder As ArrayList
    Private position As Integer = -1

    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            Try
                Return Me.pItems.Item(Me.pOrder.Item(position))
            Catch IOE As IndexOutOfRangeException
                Throw New InvalidOperationException()
            End Try
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        position += 1
        ' Returns False once the position moves past the last key; Reset moves it back to before
        ' the first key.
        Return position < pOrder.Count
    End Function

    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        position = -1
    End Sub

    Public Sub New(ByVal BaseItems As Collection, ByVal BaseSortOrder As ArrayList)
        pItems = BaseItems
        pOrder = BaseSortOrder
    End Sub

End Class
