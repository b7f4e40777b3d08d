' Keeps GCAModifier objects in a keyed Collection, alongside an ArrayList of their keys held in
' sorted order, so items can be fetched by key or by a 1-based position in that order. Add runs a
' binary search to find where the new key belongs. EngineConfig.ModifierGroupByType decides
' whether entries sort by name, name extension and group, or by value type, name and name
' extension. Every Add and Remove changes both lists together, so they stay the same length and
' match key for key. Problems are reported through ErrorCode, which the lookup, Add and Remove
' methods reset to 0 on entry: 1 for a duplicate key, 5 for an unknown key, 9 for an index out of
' range.
Option Explicit On

'A collection that automatically sorts modifiers by name and group, or by value type and name
<Serializable()> _
Public Class MultiSortedModCollection
    Implements IEnumerable
    ''' <summary>
    ''' Holds the modifiers under their keys and is never reordered; only CurSortOrder carries the
    ''' order.
    ''' </summary>
    Private pItems As Collection
    Private pError As Integer 'Most recent error code
    ''' <summary>
    ''' Entry n-1 is the key of the item returned for position n.
    ''' </summary>
    Private CurSortOrder As ArrayList 'Array holding the current sort type
    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As GCAModifier
        Get
            pError = 0
            ' Positions are 1-based, so valid values run from 1 to Count.
            If Index > pItems.Count OrElse Index < 1 Then
                pError = 9
                Return Nothing
            End If
            'Ref by index OK
            Return DirectCast(pItems.Item(CurSortOrder.Item(Index - 1)), GCAModifier)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As String) As GCAModifier
        Get
            pError = 0
            Dim Pos As Integer = CurSortOrder.IndexOf(Index)
            If Pos < 0 Then
                pError = 5
                Return Nothing
            End If
            'Ref by name OK
            Return DirectCast(pItems.Item(Index), GCAModifier)
        End Get
    End Property
    Public Sub Add(ByVal newItem As GCAModifier, ByVal Key As String)
        pError = 0
        Dim Pos As Integer
        If CurSortOrder.Count = 0 Then
            Pos = 0
        Else
            Pos = CollectionPosition(newItem)
        End If
        ' The key goes into CurSortOrder only after pItems accepts it, so a rejected duplicate
        ' leaves both lists unchanged.
        Try
            pItems.Add(newItem, Key)
            CurSortOrder.Insert(Pos, Key)
        Catch ex As Exception
            ' 457 is the runtime error number Collection.Add raises for a key already in use; any
            ' other failure is swallowed with ErrorCode left at 0.
            If Err.Number = 457 Then
                pError = 1 'Key already exists
            End If
        End Try
    End Sub
    Public Function Contains(ByVal Key As String) As Boolean
        If pItems.Contains(Key) Then Return True
        Return False
    End Function
    Private Function CPByNameAndGroup(ByVal newItem As GCAModifier) As Integer
        Dim mid As Integer
        Dim lowerbound As Integer = 0
        Dim upperbound As Integer = CurSortOrder.Count - 1
        If upperbound < lowerbound Then Return 0
        Dim ItemPos As Integer
        Dim ItemName As String
        Dim ItemNameExt As String
        Dim ItemMod As String
        Dim newname As String = newItem.Name.ToLower
        Dim newNameExt As String = newItem.NameExt.ToLower
        Dim newmod As String = newItem.Group.ToLower
        Do
            ' CInt rounds halves to even, so a range of 0 to 1 probes 0. Inserting b into [a, c]
            ' probes a (lowerbound becomes 1), then c (upperbound becomes 0), then stops and
            ' returns 1, giving [a, b, c].
            ItemPos = CInt((lowerbound + upperbound) / 2)
            ' Once the range is empty, upperbound + 1 equals lowerbound, which is the insertion
            ' point.
            If upperbound < lowerbound Then
                mid = upperbound
                Exit Do
            End If
            ItemName = pItems.Item(CurSortOrder.Item(ItemPos)).Name.ToLower
            ItemNameExt = pItems.Item(CurSortOrder.Item(ItemPos)).NameExt.ToLower
            ItemMod = pItems.Item(CurSortOrder.Item(ItemPos)).Group.ToLower
            If newname > ItemName Then
                lowerbound = ItemPos + 1
            ElseIf newname < ItemName Then
                upperbound = ItemPos - 1
            ElseIf newNameExt > ItemNameExt Then
                lowerbound = ItemPos + 1
            ElseIf newNameExt < ItemNameExt Then
                upperbound = ItemPos - 1
            ElseIf newmod > ItemMod Then
                lowerbound = ItemPos + 1
            ElseIf newmod < ItemMod Then
                upperbound = ItemPos - 1
            Else
                ' An entry equal on all three fields places the new one directly after it.
                mid = ItemPos
                Exit Do
            End If
        Loop
        ' Converts the matched or last-upper index into the ArrayList insert position.
        Return mid + 1
    End Function
    Private Function CPByValTypeAndName(ByVal newItem As GCAModifier) As Integer
        Dim mid As Integer
        Dim lowerbound As Integer = 0
        Dim upperbound As Integer = CurSortOrder.Count - 1
        If upperbound < lowerbound Then Return 0
        Dim ItemPos As Integer
        Dim ItemName As String
        Dim ItemNameExt As String
        Dim ItemVType As String
        Dim newname As String = newItem.Name.ToLower
        Dim newNameExt As String = newItem.NameExt.ToLower
        Dim newVType As String = newItem.ValueType

        Do
            ' Same search as CPByNameAndGroup, but the value type is the first key and is compared
            ' without lowering its case.
            ItemPos = CInt((lowerbound + upperbound) / 2)
            If upperbound < lowerbound Then
                mid = upperbound
                Exit Do
            End If
            ' pItems.Item returns Object, so these members are reached by late binding.
            ItemName = pItems.Item(CurSortOrder.Item(ItemPos)).name.tolower
            ItemNameExt = pItems.Item(CurSortOrder.Item(ItemPos)).nameext.tolower
            ItemVType = pItems.Item(CurSortOrder.Item(ItemPos)).valuetype
            If newVType > ItemVType Then
                lowerbound = ItemPos + 1
            ElseIf newVType < ItemVType Then
                upperbound = ItemPos - 1
            ElseIf newname > ItemName Then
                lowerbound = ItemPos + 1
            ElseIf newname < ItemName Then
                upperbound = ItemPos - 1
            ElseIf newNameExt > ItemNameExt Then
                lowerbound = ItemPos + 1
            ElseIf newNameExt < ItemNameExt Then
                upperbound = ItemPos - 1
            Else
                mid = ItemPos
                Exit Do
            End If
        Loop
        Return mid + 1
    End Function
    Private Function CollectionPosition(ByVal newItem As GCAModifier) As Integer
        ' The setting is read on every Add; entries already stored keep the positions they were
        ' given.
        If EngineConfig.ModifierGroupByType = True Then
            Return CPByValTypeAndName(newItem)
        Else
            Return CPByNameAndGroup(newItem)
        End If
    End Function
    Public Function Count() As Integer
        Dim tempI As Integer
        tempI = pItems.Count
        Return tempI
    End Function
    Public Sub Remove(ByVal Index As String)
        pError = 0
        Dim Pos As Integer = CurSortOrder.IndexOf(Index)
        If Pos < 0 Then
            pError = 5
            Exit Sub
        End If
        CurSortOrder.RemoveAt(Pos)
        pItems.Remove(Index)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        pError = 0
        'Check to see if the index is too high or low
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9
            Exit Sub
        End If
        ' The key must be read before RemoveAt, which shifts later keys down by one.
        pItems.Remove(CurSortOrder.Item(Index - 1))
        CurSortOrder.RemoveAt(Index - 1)
    End Sub
    Public Sub Clear()
        ' Fresh instances replace the old ones, so both lists are never Nothing after
        ' construction.
        pItems = New Collection
        CurSortOrder = New ArrayList
    End Sub
    Public Sub New()
        Clear()
    End Sub
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Hands the enumerator both the stored items and the key order.
        Return New SortedObjectEnumerator(pItems, CurSortOrder)
    End Function
End Class
