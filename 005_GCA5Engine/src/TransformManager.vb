Imports System.Xml

''' <summary>
''' A transform (alternate form) of a character: the traits that are active while the character
''' is in it. Traits of other transforms are made inactive by GCACharacter.CalcPointCosts.
''' </summary>
<Serializable()> Public Class Transform

    Private pName As String = ""
    Private pSafeName As String = ""

    Public Property Items As New SortedTraitCollection
    Public Property Owner As GCACharacter
    ''' <summary>
    ''' Total points of the top-level traits in the transform, set by Calculate.
    ''' </summary>
    Public Property Points As Double = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal NewName As String, ByVal NewOwner As GCACharacter)
        Name = NewName
        Owner = NewOwner
    End Sub

    Public Property Name As String
        Get
            Return pName
        End Get
        Set(ByVal value As String)
            pName = value
            ' Every set recomputes SafeName with ReturnTagSafeString, so SafeName only changes
            ' through this setter.
            pSafeName = ReturnTagSafeString(pName)
        End Set
    End Property

    ReadOnly Property SafeName As String
        Get
            Return pSafeName
        End Get
    End Property

    Public Sub AddItem(ByVal NewItem As GCATrait)
        ' A trait already present is not added twice, but Calculate still runs, so Points is
        ' refreshed either way.
        If Not Items.Contains(NewItem.CollectionKey) Then Items.Add(NewItem)
        Calculate()
    End Sub

    Public Sub RemoveItem(ByVal OldItem As GCATrait)
        ' Removing a trait that is not in the transform changes nothing except rerunning
        ' Calculate.
        If Items.Contains(OldItem.CollectionKey) Then Items.Remove(OldItem.CollectionKey)
        Calculate()
    End Sub

    Public Sub Calculate()
        Dim Total As Double = 0
        For i As Integer = 1 To Items.Count
            ' Items is read from index 1. Only traits with an empty ParentKey are summed:
            ' top-level traits of 10 and 5 plus a child of 3 give 15.
            If Items(i).ParentKey = "" Then Total += Items(i).Points
        Next
        Points = Total
    End Sub

    ''' <summary>
    ''' True if the trait, or a trait it belongs to, is in the transform.
    ''' </summary>
    Public Function ContainsItemOrParent(ByVal curItem As GCATrait) As Boolean
        ' A trait counts as contained when it is in Items directly, or through its parent chain
        ' below.
        If Items.Contains(curItem.CollectionKey) Then Return True
        If curItem.ParentKey <> "" AndAlso Owner IsNot Nothing Then
            ' The parent is looked up among the owner's traits, and the check repeats on it,
            ' walking up the chain. The walk stops with False at a top-level trait, a missing
            ' parent or a missing Owner.
            Dim parItem As GCATrait = Owner.Items.Item(curItem.ParentKey)
            If parItem IsNot Nothing Then Return ContainsItemOrParent(parItem)
        End If
        Return False
    End Function

    Public Sub CopyTo(ByVal Target As Transform)
        Target.Name = Name
        Target.Owner = Owner
        ' Target gets a new collection holding the same trait objects, so later adds or removes on
        ' either transform leave the other's list alone.
        Target.Items = New SortedTraitCollection
        For i As Integer = 1 To Items.Count
            Target.Items.Add(Items(i))
        Next
        Target.Points = Points
    End Sub

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("transform")
        Writer.WriteElementString("name", Name)
        Writer.WriteStartElement("items")
        ' The count attribute lets XMLRead skip an empty items element without reading item
        ' references.
        Writer.WriteAttributeString("count", CStr(Items.Count))
        For i As Integer = 1 To Items.Count
            Writer.WriteStartElement("item")
            ' Each item is written as its IDKey with its DisplayName. XMLRead resolves items
            ' through the owner's XMLReadItemReferences.
            Writer.WriteAttributeString("idkey", CStr(Items(i).IDKey))
            Writer.WriteElementString("name", Items(i).DisplayName)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Owner must be set first: item references are resolved against its traits.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElement As String = ""
        Dim curItem As GCATrait
        ' CurrentElement remembers the last element opened, so a Text node is taken as the name
        ' only while inside a name element.
        Do While Reader.Read()
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CurrentElement = Reader.Name.ToLower
                    If CurrentElement = "items" Then
                        ' Val gives 0 for a missing or non-numeric count, so such an items element
                        ' adds no traits.
                        If Val(Reader.GetAttribute("count")) > 0 Then
                            Reader.MoveToElement()
                            ' Each reference returned is looked up in the owner's traits by key.
                            ' References with no matching trait are dropped.
                            For Each itm As String In Owner.XMLReadItemReferences("items", Reader)
                                curItem = Owner.Items.Item(itm)
                                If curItem IsNot Nothing Then Items.Add(curItem)
                            Next
                        End If
                        CurrentElement = ""
                    End If
                Case XmlNodeType.Text
                    If CurrentElement = "name" Then Name = Reader.Value
                Case XmlNodeType.EndElement
                    ' Reading stops at the closing transform element, with a case-sensitive name
                    ' test, unlike the lower-cased element names above.
                    If Reader.Name = "transform" Then Exit Do
                    CurrentElement = ""
            End Select
        Loop
        ' Points is not read from the file but recomputed from the items loaded.
        Calculate()
        Return True
    End Function

End Class

''' <summary>
''' A character's transforms, by name and by safe name (kept in step).
''' </summary>
<Serializable()> Partial Public Class TransformManager
    Implements IEnumerable

    Private MyOwner As GCACharacter
    ''' <summary>
    ''' Both collections hold the same Transform objects, so every add and remove must touch both.
    ''' </summary>
    Private MyTransformsByName As New Collection
    Private MyTransformsBySafeName As New Collection

    Public Sub New(ByVal Owner As GCACharacter)
        MyOwner = Owner
    End Sub

    ''' <summary>
    ''' Refuses a transform with a blank name, or whose name or safe name is taken.
    ''' </summary>
    Public Function Add(ByVal NewTransform As Transform) As Boolean
        ' A transform with an empty name is refused before either key is checked.
        If NewTransform.Name = "" Then Return False
        If MyTransformsByName.Contains(NewTransform.Name) Then Return False
        If MyTransformsBySafeName.Contains(NewTransform.SafeName) Then Return False
        ' A transform without an owner takes this manager's character.
        If NewTransform.Owner Is Nothing Then NewTransform.Owner = MyOwner
        MyTransformsByName.Add(NewTransform, NewTransform.Name)
        MyTransformsBySafeName.Add(NewTransform, NewTransform.SafeName)
        Return True
    End Function

    Public Function Contains(ByVal TransformName As String) As Boolean
        Return MyTransformsByName.Contains(TransformName)
    End Function

    Public Function ContainsBySafeName(ByVal SafeName As String) As Boolean
        Return MyTransformsBySafeName.Contains(SafeName)
    End Function

    Public Function Remove(ByVal TransformName As String) As Boolean
        If Not MyTransformsByName.Contains(TransformName) Then Return False
        ' The safe-name key is read from the stored transform, because the caller supplies only
        ' the name.
        Dim SafeName As String = CType(MyTransformsByName(TransformName), Transform).SafeName
        MyTransformsByName.Remove(TransformName)
        MyTransformsBySafeName.Remove(SafeName)
        Return True
    End Function

    Public Function Count() As Integer
        Return MyTransformsByName.Count
    End Function

    Default Public ReadOnly Property Item(ByVal Index As String) As Transform
        Get
            ' An unknown name returns Nothing instead of raising an error.
            If MyTransformsByName.Contains(Index) Then Return CType(MyTransformsByName(Index), Transform)
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Transform
        Get
            ' The position is 1-based, as for a Visual Basic Collection, and an out-of-range index
            ' is not caught here.
            Return CType(MyTransformsByName(Index), Transform)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumeration follows the by-name collection, in the order transforms were added.
        Return MyTransformsByName.GetEnumerator()
    End Function

    Public Function ItemIsInATransform(ByVal curItem As GCATrait) As Boolean
        If curItem Is Nothing Then Return False
        For Each curTransform As Transform In MyTransformsByName
            ' The parent chain is checked too, so a child trait counts as assigned when its parent
            ' is in any transform.
            If curTransform.ContainsItemOrParent(curItem) Then Return True
        Next
        Return False
    End Function

    Public Sub RemoveItemFromAllTransforms(ByVal OldItem As GCATrait)
        For Each curTransform As Transform In MyTransformsByName
            ' RemoveItem recalculates each transform's Points, including transforms that never
            ' held the trait.
            curTransform.RemoveItem(OldItem)
        Next
    End Sub

    ''' <summary>
    ''' The transform of that name, made and added if there is none yet.
    ''' </summary>
    Public Function CreateTransform(ByVal TransformName As String) As Transform
        If Contains(TransformName) Then Return Item(TransformName)
        Dim NewTransform As New Transform(TransformName, MyOwner)
        ' Add fails for a blank name, or when a different name reduces to a safe name already in
        ' use.
        If Add(NewTransform) Then Return NewTransform
        ' In the safe-name clash case, the transform already stored under that safe name is
        ' returned instead of a new one. A blank name falls through to Nothing.
        If ContainsBySafeName(NewTransform.SafeName) Then Return CType(MyTransformsBySafeName(NewTransform.SafeName), Transform)
        Return Nothing
    End Function

    ''' <summary>
    ''' The top-level traits that transforms switch (every list but attributes and equipment) and
    ''' that are in no transform, as an unstored transform.
    ''' </summary>
    Public Function UnassignedItemsAsTransform(ByVal OwnerChar As GCACharacter) As Transform
        ' The result is built new on each call and never added to this manager, so it does not
        ' appear in Count, enumeration or XMLWrite.
        Dim RetVal As New Transform(AllUnassignedItemsText, OwnerChar)
        For Each curItem As GCATrait In OwnerChar.Items
            ' Only top-level traits are collected. Their children are not collected separately.
            If curItem.ParentKey <> "" Then Continue For
            If curItem.ItemType = TraitTypes.Stats OrElse curItem.ItemType = TraitTypes.Equipment Then Continue For
            If ItemIsInATransform(curItem) Then Continue For
            If Not RetVal.Items.Contains(curItem.CollectionKey) Then RetVal.Items.Add(curItem)
        Next
        RetVal.Calculate()
        Return RetVal
    End Function

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("transforms")
        ' The count written is the number of stored transforms, before each one writes its own
        ' element.
        Writer.WriteAttributeString("count", CStr(MyTransformsByName.Count))
        For Each curTransform As Transform In MyTransformsByName
            curTransform.XMLWrite(Writer)
        Next
        Writer.WriteEndElement()
    End Sub

End Class
