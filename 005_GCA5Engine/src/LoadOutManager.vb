' Keeps a character's named loadouts in two Visual Basic Collections, one keyed by Name and one by
' SafeName. Add and both Remove methods update the two together, so each loadout is reachable by
' either key and neither key can repeat. Enumeration, Count, integer indexing and XMLWrite all go
' through the Name collection. The unassigned-item methods scan the character's GearType.Item
' traits for top-level traits that no stored loadout holds; they return those traits' weight
' total, a collection of them, or a loadout named AllUnassignedItemsText, which the string indexer
' also builds on request. CreateLoadout hands back an existing loadout when the name or its
' SafeName is already taken.
Imports System.Xml

<Serializable()> Public Class LoadOutManager
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' pError records why the last Add failed: 1 for a blank name, 2 for a taken name, 3 for a
    ''' taken SafeName. A successful Add does not reset it, so ErrorCode is meaningful only right
    ''' after Add returns False.
    ''' </summary>
    Private pError As Integer = 0
    Private MyOwner As GCACharacter
    Private MyLoadOutsByName As Collection
    Private MyLoadOutsBySafeName As Collection

    Public Sub New(ByVal Owner As GCACharacter)
        MyOwner = Owner
        MyLoadOutsByName = New Collection
        MyLoadOutsBySafeName = New Collection
    End Sub

    ''' <summary>
    ''' Clear drops every loadout but keeps MyOwner and leaves pError unchanged.
    ''' </summary>
    Public Sub Clear()
        MyLoadOutsByName = New Collection
        MyLoadOutsBySafeName = New Collection

    End Sub

    Public Function Add(ByVal NewLoadOut As LoadOut) As Boolean
        If (NewLoadOut.Name = "") Then
            pError = 1
            Return False
        End If

        ' Both keys are checked before either insert, so a failed Add never leaves a loadout in
        ' only one collection. Collection keys compare without regard to case, so "Travel" and
        ' "travel" clash.
        If MyLoadOutsByName.Contains(NewLoadOut.Name) Then
            pError = 2
            Return False
        End If

        If MyLoadOutsBySafeName.Contains(NewLoadOut.SafeName) Then
            pError = 3
            Return False
        End If

        MyLoadOutsByName.Add(NewLoadOut, NewLoadOut.Name)
        MyLoadOutsBySafeName.Add(NewLoadOut, NewLoadOut.SafeName)

        Return True

    End Function

    Public Function Contains(ByVal LoadOutName As String) As Boolean
        If MyLoadOutsByName.Contains(LoadOutName) = True Then Return True
        Return False

    End Function

    Public Function ContainsBySafeName(ByVal LoadOutName As String) As Boolean
        If MyLoadOutsBySafeName.Contains(LoadOutName) = True Then Return True
        Return False

    End Function

    Public Function Remove(ByVal LoadOutName As String) As Boolean
        Dim SafeName As String

        If MyLoadOutsByName.Contains(LoadOutName) Then
            ' The SafeName is read from the stored loadout before removal, so the matching entry
            ' in the other collection can be removed too.
            SafeName = MyLoadOutsByName.Item(LoadOutName).SafeName
            MyLoadOutsByName.Remove(LoadOutName)
            MyLoadOutsBySafeName.Remove(SafeName)
            Return True
        End If

        Return False

    End Function

    Public Function RemoveBySafeName(ByVal LoadOutName As String) As Boolean
        Dim Name As String

        If MyLoadOutsBySafeName.Contains(LoadOutName) Then
            ' This mirrors Remove: the Name is fetched first so that both collections lose the
            ' same loadout.
            Name = MyLoadOutsBySafeName.Item(LoadOutName).Name
            MyLoadOutsBySafeName.Remove(LoadOutName)
            MyLoadOutsByName.Remove(Name)
            Return True
        End If

        Return False

    End Function

    Public Function ErrorCode() As Integer
        Return pError

    End Function

    Public Function Count() As Integer
        Return MyLoadOutsByName.Count

    End Function

    Default Public ReadOnly Property Item(ByVal Index As String) As LoadOut
        Get
            ' A stored name is checked first, so a stored loadout takes precedence over the
            ' synthetic one. A name matching AllUnassignedItemsText, ignoring case, gets a freshly
            ' built loadout that is never added to the manager; any other unknown name gets
            ' Nothing.
            If MyLoadOutsByName.Contains(Index) Then
                Return MyLoadOutsByName(Index)
            ElseIf Index.ToLower = modConstants.AllUnassignedItemsText.ToLower Then
                Return UnassignedItemsAsLoadout(MyOwner)
            Else
                Return Nothing
            End If

        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As LoadOut
        Get
            ' The index is 1-based, as for Collection, and an out-of-range index raises an
            ' exception instead of returning Nothing.
            Return MyLoadOutsByName(Index)
        End Get
    End Property

    Public ReadOnly Property ItemBySafeName(ByVal Index) As LoadOut
        Get
            ' Index is untyped. An Integer is a 1-based position checked against Count; a String
            ' is a SafeName key; blank strings and other types give Nothing. Positions match those
            ' in the Name collection because both collections gain and lose entries together.
            If Index Is Nothing Then Return Nothing
            If TypeOf Index Is Integer Then
                If Index < 1 Then Return Nothing
                If Index > MyLoadOutsByName.Count Then Return Nothing
                Return MyLoadOutsBySafeName.Item(CInt(Index))
            ElseIf TypeOf Index Is String Then
                If Index.trim() = "" Then Return Nothing
            Else
                Return Nothing
            End If

            ' Only non-blank strings reach this point, since Integer and other indexes have
            ' already returned.
            If MyLoadOutsBySafeName.Contains(CType(Index, String)) Then
                Return MyLoadOutsBySafeName.Item(Index)
            Else
                Return Nothing
            End If

        End Get
    End Property

    Public Function ItemIsInALoadOut(ByVal curItem As GCATrait) As Boolean
        Dim curLoadOut As LoadOut
        If curItem Is Nothing Then Return False

        ' Only stored loadouts are searched, so the synthetic unassigned loadout never counts.
        ' ContainsItemOrParent also matches an item through its parent.
        For Each curLoadOut In MyLoadOutsByName
            If curLoadOut.ContainsItemOrParent(curItem) = True Then Return True
        Next
        Return False

    End Function

    Public Sub RemoveItemFromAllLoadouts(ByVal RemoveItem As GCATrait)
        Dim thisLoadOut As LoadOut

        For Each thisLoadOut In MyLoadOutsByName
            thisLoadOut.RemoveItem(RemoveItem)
        Next

    End Sub

    Public Function WeightOfUnassignedItems(ByVal OwnerChar As GCACharacter) As Single
        Dim curItem As GCATrait
        Dim ItemTotalWeight As Single = 0

        ' The same filter appears in all three unassigned methods: traits with a non-empty
        ' ParentKey are skipped, as are traits that any stored loadout holds. The check runs once
        ' per item and walks every loadout each time.
        For i = 1 To (OwnerChar.ItemsByType(GearType.Item).Count())
            curItem = OwnerChar.ItemsByType(GearType.Item).Item(i)
            If curItem.ParentKey <> "" Then Continue For
            If Me.ItemIsInALoadOut(curItem) = True Then Continue For
            ' Val takes the leading number of the weight tag, so "12.5 lbs" adds 12.5 and a blank
            ' or non-numeric tag adds 0.
            ItemTotalWeight += Val(curItem.TagItem("weight"))
        Next

        Return ItemTotalWeight

    End Function

    Public Function UnassignedItems(ByVal OwnerChar As GCACharacter) As Collection
        Dim curItem As GCATrait
        Dim RetVal As New Collection

        For i = 1 To (OwnerChar.ItemsByType(GearType.Item).Count())
            curItem = OwnerChar.ItemsByType(GearType.Item).Item(i)
            If curItem.ParentKey <> "" Then Continue For
            If Me.ItemIsInALoadOut(curItem) = True Then Continue For
            ' Items are keyed by CollectionKey; a key already present would make Collection.Add
            ' raise an exception.
            RetVal.Add(curItem, curItem.CollectionKey)
        Next

        Return RetVal

    End Function

    Public Function UnassignedItemsAsLoadout(ByVal OwnerChar As GCACharacter) As LoadOut
        Dim curItem As GCATrait
        ' The loadout is built for the OwnerChar passed in, not for MyOwner.
        Dim RetVal As New LoadOut(AllUnassignedItemsText, OwnerChar)

        For i = 1 To (OwnerChar.ItemsByType(GearType.Item).Count())
            curItem = OwnerChar.ItemsByType(GearType.Item).Item(i)
            If curItem.ParentKey <> "" Then Continue For
            If Me.ItemIsInALoadOut(curItem) = True Then Continue For
            RetVal.AddItem(curItem)
        Next
        Return RetVal

    End Function

    Public Function UnassignedItemsAsLoadoutWithProtection(ByVal OwnerChar As GCACharacter) As LoadOut
        Dim RetVal As LoadOut = UnassignedItemsAsLoadout(OwnerChar)
        Dim ArmorCollection As Collection = RetVal.AllPossibleArmorItems()
        Dim curArmor As GCATrait
        For i = 1 To ArmorCollection.Count()
            curArmor = ArmorCollection.Item(i)
            ' Only armor carrying a chardr or chardb tag is placed. An aa tag sends it to
            ' ArmorItems, and a shieldarc tag sends it to ShieldItems with its arc keyed by
            ' CollectionKey. An item with both tags lands in both.
            If curArmor.TagItem("chardr") <> "" OrElse curArmor.TagItem("chardb") <> "" Then
                'If we have a armor/barrier trait that offers
                'protection it needs to be put on the right type
                'of loadout
                If curArmor.TagItem("aa") <> "" Then RetVal.ArmorItems.Add(curArmor)
                If curArmor.TagItem("shieldarc") <> "" Then
                    RetVal.ShieldItems.Add(curArmor)
                    RetVal.ShieldArcs.Add(curArmor.TagItem("shieldarc"), curArmor.CollectionKey)
                End If
            End If
        Next

        ' Each rebuild runs only when something was added to its list.
        If RetVal.ArmorItems.Count() > 0 Then RetVal.RebuildActiveArmorParts()
        If RetVal.ShieldItems.Count() > 0 Then RetVal.RebuildActiveShields()

        ' The character's default body, body image and hit table are copied in before Calculate,
        ' so the calculation uses them.
        OwnerChar.DefaultBody.CopyTo(RetVal.Body)
        OwnerChar.DefaultBodyImage.CopyTo(RetVal.BodyImage)
        OwnerChar.DefaultHitTable.CopyTo(RetVal.HitTable)
        RetVal.Calculate()

        Return RetVal

    End Function

    Public Sub ChangeBodyTypes(ByVal NewBodyType As String)
        Dim thisLoadOut As LoadOut

        For Each thisLoadOut In MyLoadOutsByName
            ' Each loadout is recalculated right after its body type changes.
            thisLoadOut.ChangeBodyType(NewBodyType)
            thisLoadOut.Calculate()
        Next

    End Sub

    Public Function CreateLoadout(ByVal LoadoutName As String) As LoadOut
        ' An existing name returns the stored loadout without calling Add.
        If Me.Contains(LoadoutName) = True Then Return Me.Item(LoadoutName)

        Dim RetVal As New LoadOut(LoadoutName, MyOwner)

        If Me.Add(RetVal) = True Then
            Return RetVal
        Else
            Select Case pError
                Case 1 'Blank name (could not happen?)
                    Return Nothing
                Case 2 'Name already in use (should be captured above)
                    Return Me.Item(LoadoutName)
                Case 3 'The name is new, but safe name clashes with an existing loadout
                    ' When a new name produces a SafeName that is already used, the loadout
                    ' already holding that SafeName is returned. Its Name can therefore differ
                    ' from LoadoutName.
                    Return ItemBySafeName(RetVal.SafeName)
                Case Else
                    Return Nothing
            End Select
        End If

    End Function

    Function GetEnumerator() As System.Collections.IEnumerator _
    Implements System.Collections.IEnumerable.GetEnumerator
        ' Because this enumerates the Name collection, For Each visits loadouts in the order they
        ' were added.
        GetEnumerator = MyLoadOutsByName.GetEnumerator

    End Function

    'Write 
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("loadouts")
        ' The count covers only stored loadouts; the synthetic unassigned loadout is never
        ' written.
        Writer.WriteAttributeString("count", CStr(MyLoadOutsByName.Count))
        For Each curLoadout As LoadOut In MyLoadOutsByName
            curLoadout.XMLWrite(Writer)
        Next
        Writer.WriteEndElement()

    End Sub

End Class
