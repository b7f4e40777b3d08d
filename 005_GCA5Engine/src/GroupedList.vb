' Keeps named groups in insertion order with case-insensitive keys, at three levels. Group holds
' RefItem entries keyed by lowercased name plus lowercased extension plus item type, and reads and
' writes itself as a "group" XML element. GroupedList holds plain strings keyed by their lowercase
' form. GroupedListManager maps lowercased group names to GroupedList instances. Add, Remove and
' the indexers of Group and GroupedList reset ErrorCode before setting it, so callers must read it
' straight after the call it belongs to.
Imports System.Xml

<Serializable()> _
Public Class Group

    ''' <summary>
    ''' Visual Basic Collection of RefItem, 1-based and in insertion order, keyed by the composite
    ''' key that Add builds.
    ''' </summary>
    Friend Items As Collection
    ''' <summary>
    ''' Outcome of the last Add, Remove or indexer call, exposed through ErrorCode.
    ''' </summary>
    Private pError As Integer
    Public Property Name As String
    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property

    Public Sub New()
        Name = ""
        Items = New Collection
        pError = 0
    End Sub

    Public Sub Clear()
        Name = ""
        Items = New Collection
        pError = ErrNum.Nothing
    End Sub

    Public Function Add(ByVal Item As RefItem) As Boolean
        Dim TheKey As String = ""
        pError = ErrNum.Nothing
        ' Example: Name "Acrobatics", NameExt "" and ItemType 3 give the key "acrobatics3".
        TheKey = Item.Name.ToLower & Item.NameExt.ToLower & Item.ItemType
        ' A duplicate key is refused with AlreadyPresent, and the item already stored stays
        ' unchanged.
        If Items.Contains(TheKey) Then
            pError = ErrNum.AlreadyPresent
            Return False
        End If
        Try
            Items.Add(Item, TheKey)
        Catch ex As Exception
            ' On an unexpected failure a message box is shown and False is returned, while
            ' ErrorCode stays at Nothing.
            MsgBox("Group.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds the same key as Add from the trait's name, extension and type, so it matches a stored
    ''' RefItem that has those three values.
    ''' </summary>
    Public Function Contains(ByVal Item As GCATrait) As Boolean
        Dim TheKey As String = ""
        TheKey = Item.Name.ToLower & Item.NameExt.ToLower & Item.ItemType
        If Items.Contains(TheKey) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsByNameAndExtAndType(ByVal ItemName As String, ByVal ItemExt As String, ByVal ItemType As Integer) As Boolean
        Dim TheKey As String = ""
        TheKey = ItemName.ToLower & ItemExt.ToLower & ItemType
        If Items.Contains(TheKey) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsByNameAndTypeWithNoExt(ByVal ItemName As String, ByVal ItemType As Integer) As Boolean
        Dim rItem As RefItem
        Dim TheKey As String = ItemName.ToLower
        ' Scans every item in order, compares the name without regard to case, requires the
        ' extension to be exactly empty and the type to be equal, and stops at the first match.
        For Each rItem In Items
            If rItem.Name.ToLower = TheKey AndAlso rItem.NameExt = "" AndAlso rItem.ItemType = ItemType Then Return True
        Next
        Return False
    End Function

    Public Function Count() As Integer
        Return Items.Count
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As RefItem
        Get
            pError = ErrNum.Nothing
            ' Indices are 1-based. Zero, negative or past-the-end values return Nothing with
            ' ItemNotFound.
            If Index > 0 And Index <= Items.Count Then
                Return Items(Index)
            End If
            pError = ErrNum.ItemNotFound
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As RefItem
        Get
            pError = ErrNum.Nothing
            ' The string is looked up as given and is not lowercased, so it must match the key
            ' exactly as Add built it.
            If Items.Contains(Index) Then
                Return Items(Index)
            Else
                pError = ErrNum.TargetNotFound
                Return Nothing
            End If
        End Get
    End Property

    Public Function Remove(ByVal Index As String) As Boolean
        pError = ErrNum.Nothing
        If Items.Contains(Index) Then
            Items.Remove(Index)
            Return True
        Else
            pError = ErrNum.TargetNotFound
            Return False
        End If
    End Function

    Public Function Remove(ByVal Index As Integer) As Boolean
        pError = ErrNum.Nothing
        If Index < 1 OrElse Index > Items.Count Then
            pError = ErrNum.ItemNotFound
            Return False
        Else
            ' Removing by position shifts later items down by one, so code that removes while
            ' counting upward will skip items.
            Items.Remove(Index)
            Return True
        End If
    End Function

    Public Sub CopyTo(ByVal TargetCopy As Group)
        Dim rItem, newItem As RefItem
        Dim i As Integer

        ' The target is cleared first, so it ends up holding only this group's entries, in the
        ' same order.
        TargetCopy.Clear()
        TargetCopy.Name = Name
        For i = 1 To Items.Count
            rItem = Me(i)
            ' Each copy is a new RefItem that carries only the name, extension and type, so the
            ' two groups share no item objects.
            newItem = New RefItem()
            newItem.Name = rItem.Name
            newItem.NameExt = rItem.NameExt
            newItem.ItemType = rItem.ItemType
            TargetCopy.Add(newItem)
        Next

    End Sub

    ''' <summary>
    ''' Reads until the closing "group" element or until input ends. Each element name is remembered
    ''' so that text after "name" sets Name. Each "groupitem" is handed to RefItem.XMLRead and is
    ''' added only when that call returns True. Duplicates are dropped silently by Add, and the
    ''' function returns True in every case.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim SettingName As String = ""

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    SettingName = Reader.Name
                    If Reader.Name = "groupitem" Then
                        Dim rItem As New RefItem
                        If rItem.XMLRead(Reader) Then Add(rItem)
                    End If
                Case XmlNodeType.Text
                    Dim SettingValue As String = Reader.Value
                    Select Case SettingName
                        Case "name"
                            Name = SettingValue
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "group" Then Exit While
            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Writes a count attribute, then the name element, then each item in collection order, which
    ''' is the layout XMLRead consumes.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Dim aItem As RefItem
        Dim i As Integer

        Writer.WriteStartElement("group")

        Writer.WriteAttributeString("count", Items.Count.ToString)
        Writer.WriteElementString("name", Name)

        For i = 1 To Items.Count
            aItem = Me(i)
            aItem.XMLWrite(Writer)
        Next

        Writer.WriteEndElement()
    End Sub

End Class

<Serializable()> _
Public Class GroupedList

    ''' <summary>
    ''' Strings keyed by their lowercase form, while the stored value keeps the caller's casing.
    ''' </summary>
    Private Items As Collection
    Private pError As Integer
    Public Property Name As String
    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property

    Public Sub New()
        Name = ""
        Items = New Collection
        pError = 0
    End Sub

    Public Sub Clear()
        Name = ""
        Items = New Collection
        pError = ErrNum.Nothing
    End Sub

    ''' <summary>
    ''' Example: Add("Fire") then Add("fire") returns False with AlreadyPresent, and "Fire" stays
    ''' stored.
    ''' </summary>
    Public Function Add(ByVal Item As String) As Boolean
        pError = ErrNum.Nothing
        If Items.Contains(Item.ToLower) Then
            pError = ErrNum.AlreadyPresent
            Return False
        End If
        Try
            Items.Add(Item, Item.ToLower)
        Catch ex As Exception
            MsgBox("GroupedList.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    Public Function Contains(ByVal Item As String) As Boolean
        If Items.Contains(Item.ToLower) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Count() As Integer
        Return Items.Count
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            pError = ErrNum.Nothing
            If Index > 0 And Index <= Items.Count Then
                Return Items(Index)
            End If
            pError = ErrNum.ItemNotFound
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As String
        Get
            pError = ErrNum.Nothing
            ' The index is lowercased, so lookups ignore case and return the string with its
            ' original casing.
            If Items.Contains(Index.ToLower) Then
                Return Items(Index.ToLower)
            Else
                pError = ErrNum.TargetNotFound
                Return Nothing
            End If
        End Get
    End Property

    Public Function Remove(ByVal Index As String) As Boolean
        pError = ErrNum.Nothing
        If Items.Contains(Index.ToLower) Then
            Items.Remove(Index.ToLower)
            Return True
        Else
            pError = ErrNum.TargetNotFound
            Return False
        End If
    End Function

    Public Function Remove(ByVal Index As Integer) As Boolean
        pError = ErrNum.Nothing
        If Index < 1 OrElse Index > Items.Count Then
            pError = ErrNum.ItemNotFound
            Return False
        Else
            ' As in Group, later items shift down by one after a removal by position.
            Items.Remove(Index)
            Return True
        End If
    End Function

    Public Sub CopyTo(ByVal TargetCopy As GroupedList)
        Dim rItem, newItem As String
        Dim i As Integer

        TargetCopy.Clear()
        TargetCopy.Name = Name
        ' Rebuilds the target through its own Add, so order and lowercase keys are preserved.
        For i = 1 To Items.Count
            rItem = Me(i)
            newItem = rItem
            TargetCopy.Add(newItem)
        Next

    End Sub

End Class

<Serializable()> _
Public Class GroupedListManager


    ''' <summary>
    ''' Groups keyed by lowercased group name.
    ''' </summary>
    Private Items As New Dictionary(Of String, GroupedList)

    Public Sub New()

    End Sub

    Public Sub Clear()
        Items = New Dictionary(Of String, GroupedList)
    End Sub

    Public Function Contains(ByVal GroupName As String) As Boolean
        GroupName = GroupName.ToLower
        If Items.ContainsKey(GroupName) Then Return True
        Return False
    End Function

    Public Function Count() As Integer
        Return Items.Count
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As GroupedList
        Get
            ' Zero-based, unlike Group and GroupedList. ElementAt walks the dictionary's
            ' enumeration from the start on every call.
            If Index >= 0 AndAlso Index < Items.Count Then
                Return Items.ElementAt(Index).Value
            End If
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As String) As GroupedList
        Get
            Dim key As String = Index.ToLower
            If Items.ContainsKey(key) Then
                Return Items(key)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Keys the group by its lowercased Name and refuses a duplicate by returning False, without
    ''' replacing the stored group.
    ''' </summary>
    Private Function Add(ByVal theGroup As GroupedList) As Boolean
        Dim key As String = theGroup.Name.ToLower
        If Items.ContainsKey(key) Then
            Return False
        End If
        Items.Add(key, theGroup)
        Return True
    End Function

    ''' <summary>
    ''' Returns the existing list when the name is already present. Example: NewGroup("Skills") then
    ''' NewGroup("SKILLS") both return one list whose Name is "Skills".
    ''' </summary>
    Public Function NewGroup(ByVal GroupName As String) As GroupedList
        Dim result As GroupedList
        Dim key As String = GroupName.ToLower
        If Items.ContainsKey(key) Then
            Return Items(key)
        End If
        result = New GroupedList
        result.Name = GroupName
        Items.Add(key, result)
        Return Items(key)
    End Function

    Public Function AllGroupNames() As Collection
        Dim kvp As KeyValuePair(Of String, GroupedList)
        Dim result As New Collection

        ' Each lowercased key is used as both the value and the key of the result, so callers get
        ' the lowercase names, not the original casing.
        For Each kvp In Items
            result.Add(kvp.Key, kvp.Key)
        Next
        Return result
    End Function

    Public Sub CopyTo(ByVal TargetCopy As GroupedListManager)
        Dim kvp As KeyValuePair(Of String, GroupedList)
        Dim targetGroup As GroupedList

        TargetCopy.Clear()
        For Each kvp In Items
            ' NewGroup receives the lowercased key, but GroupedList.CopyTo then sets the target's
            ' Name to the source Name, which restores the original casing.
            targetGroup = TargetCopy.NewGroup(kvp.Key)
            Items(kvp.Key).CopyTo(targetGroup)
        Next
    End Sub

End Class
