Imports System.Xml

<Serializable()>
Public Class LoadOut

  Private MyOwner As GCACharacter

  Private pName As String
  Private pSafeName As String
  Private pWeight As Double
  Private pShieldDB As Integer
  Private pHexMask As String
  Private pFacingDB(6) As Integer
  Private pOverlappingShieldArcs As Boolean

  Private pUnstackedDeflectItems As Boolean = False
  ReadOnly Property ThereAreUnstackedDeflectItems() As Boolean
    Get
      Return pUnstackedDeflectItems
    End Get
  End Property

  Private pUnstackedFortifyItems As Boolean = False
  ReadOnly Property ThereAreUnstackedFortifyItems() As Boolean
    Get
      Return pUnstackedFortifyItems
    End Get
  End Property

  Private pActiveDefenseDBBonus As Integer = 0
  Public Function ActiveDefenseDBBonus() As Integer
    Return pActiveDefenseDBBonus
  End Function

  Public Property AlwaysAutoCalcArmor As Boolean = True
  Public Property Items As SortedTraitCollection 'References to any trait
  Public Property ArmorItems As SortedTraitCollection 'References to items worn or carried which provide DR/DB
  Public Property OrderedLayers As Collection 'collection of LayerItem class objects
  Public Property UserOrderedLayers As Boolean = False
  Public Property LayerSeparator As String = "+"
  Public Property ShieldItems As SortedTraitCollection
  Public Property ShieldArcs As Collection
  Public Property Body As Body
  Public Property HitTable As HitLocationTable
  Public Property BodyImage As New ImageReference

  Public Property Owner As GCACharacter ' The character who owns this as a possible load out.
    Get
      Return MyOwner
    End Get
    Set(ByVal value As GCACharacter)
      MyOwner = value
      ' Body and hit table are only initialized while still empty, so reassigning the owner keeps
      ' existing data.
      If Me.Body.Count = 0 AndAlso MyOwner IsNot Nothing Then
        MyOwner.InitBody(Body)
      End If
      If HitTable.Name = "" AndAlso MyOwner IsNot Nothing Then
        MyOwner.InitHitTable(HitTable)
      End If
      Call InitBodyImage()
    End Set
  End Property

  Public Property Name As String
    Get
      Return pName
    End Get
    Set(ByVal value As String)
      pName = value
      ' SafeName only follows Name through this setter.
      pSafeName = ReturnTagSafeString(pName)
    End Set
  End Property

  ReadOnly Property SafeName As String
    Get
      Return pSafeName
    End Get
  End Property

  Public Property Weight As Double
    Get
      Return pWeight
    End Get
    Set(ByVal value As Double)
      pWeight = value
    End Set
  End Property

  Public Property ShieldDB As Integer
    Get
      Return pShieldDB
    End Get
    Set(ByVal value As Integer)
      pShieldDB = value
    End Set
  End Property

  Public Property HexMask As String
    Get
      Return pHexMask
    End Get
    Set(ByVal value As String)
      pHexMask = value
    End Set
  End Property

  Default Public Property FacingDB(ByVal index As Integer) As Integer
    Get
      ' Index 0 of the array is never used. Reads outside 1-6 give 0, and writes there are
      ' ignored.
      If index < 1 Or index > 6 Then Return 0
      Return pFacingDB(index)
    End Get
    Set(ByVal value As Integer)
      If index < 1 Or index > 6 Then Exit Property
      pFacingDB(index) = value
    End Set
  End Property

  Public Property OverlappingShieldArcs As Boolean
    Get
      Return pOverlappingShieldArcs
    End Get
    Set(ByVal value As Boolean)
      pOverlappingShieldArcs = value
    End Set
  End Property

  Public Sub New(ByVal SetName As String, ByVal SetOwner As GCACharacter)

    Call InitializeData()
    Name = SetName

    Owner = SetOwner

    ' InitializeData ran before any owner was set, so nothing was copied then. This now copies the
    ' owner's default body over what the owner setter set up.
    Call InitBody()

    Call InitBodyImage()

    Call InitHitTable()

  End Sub

  Public Sub New()
    Call InitializeData()
  End Sub

  Private Sub InitBodyImage()
    If MyOwner IsNot Nothing Then
      If Me.BodyImage.FileName = "" Then
        If MyOwner.DefaultBodyImage IsNot Nothing Then
          MyOwner.DefaultBodyImage.CopyTo(BodyImage)

        End If
      End If
    End If
  End Sub

  Private Sub InitBody()
    If MyOwner IsNot Nothing Then
      If MyOwner.DefaultBody IsNot Nothing Then
        MyOwner.DefaultBody.CopyTo(Body)
      End If
    End If

  End Sub

  Private Sub InitHitTable()
    If MyOwner IsNot Nothing Then
      If MyOwner.DefaultHitTable IsNot Nothing Then
        MyOwner.DefaultHitTable.CopyTo(HitTable)
      End If
    End If

  End Sub

  Private Sub InitializeData()
    pName = ""
    pSafeName = ""
    pWeight = 0
    pShieldDB = 0
    pHexMask = "------"
    For i = 1 To 6
      pFacingDB(i) = 0
    Next i
    pOverlappingShieldArcs = False

    Items = New SortedTraitCollection
    ArmorItems = New SortedTraitCollection

    ShieldItems = New SortedTraitCollection
    ShieldArcs = New Collection
    OrderedLayers = New Collection
    UserOrderedLayers = False
    LayerSeparator = "+"

    Body = New Body
    Call InitBody()

    HitTable = New HitLocationTable
    Call InitHitTable()

    BodyImage = New ImageReference
    Call InitBodyImage()

  End Sub

  Public Sub ClearFacings()
    For i = 1 To 6
      pFacingDB(i) = 0
    Next i
    pHexMask = "------"
    pOverlappingShieldArcs = False

  End Sub

  Public Function EncLevel() As Integer
    ' Needs an owner; the same holds for ToString.
    Return MyOwner.GetEncLevel(pWeight)
  End Function

  Public Sub Calculate()
    Dim itm As GCATrait

    pWeight = 0
    For i = 1 To Items.Count
      itm = Items(i)
      ' Only top-level items count toward weight: those with no parent, not marked owned="yes",
      ' and carrying a weight tag. CDbl raises an exception if that tag is not numeric.
      If itm.ParentKey = "" AndAlso itm.TagItem("owned") <> "yes" AndAlso itm.TagItem("weight") <> "" Then

        pWeight = pWeight + CDbl(itm.TagItem("weight"))
      End If

    Next i

    RebuildActiveShields()
    RebuildActiveArmorParts()
    Return

  End Sub

  Public Sub CopyTo(ByVal TargetCopy As LoadOut)
    Dim itm As GCATrait
    Dim LayerItem As GCA5Engine.LayerItem

    TargetCopy.Name = pName
    TargetCopy.Weight = pWeight
    ' Owner is set before Body and HitTable are copied, so whatever the owner setter initializes
    ' is then overwritten by this load-out's data.
    TargetCopy.Owner = MyOwner
    TargetCopy.ShieldDB = pShieldDB
    TargetCopy.HexMask = pHexMask

    For i = 1 To 6
      TargetCopy.FacingDB(i) = pFacingDB(i)
    Next

    TargetCopy.AlwaysAutoCalcArmor = AlwaysAutoCalcArmor

    'copy the trait references - this works since they're basic references with little other data
    TargetCopy.Items = New SortedTraitCollection

    For i = 1 To Items.Count
      TargetCopy.Items.Add(Items(i))
    Next i

    'copy the armor trait references - this works since they're basic references with little other data
    TargetCopy.ArmorItems = New SortedTraitCollection
    For i = 1 To ArmorItems.Count
      TargetCopy.ArmorItems.Add(ArmorItems(i))
    Next i

    ' to ensure that we attain a unique copy of the layers collections, not a reference - follow the process at:
    ' http://www.visualbasicforum.net/showthread.php?197400-Copying-an-object-s-property
    TargetCopy.OrderedLayers = New Collection

    For i = 1 To OrderedLayers.Count
      LayerItem = OrderedLayers.Item(i)
      itm = LayerItem.Item
      ' The target gets a new collection holding copies of these LayerItem entries, keyed by
      ' their item.
      Dim NewLayerItem As GCA5Engine.LayerItem = New GCA5Engine.LayerItem
      NewLayerItem.Item = itm
      NewLayerItem.IsInnate = LayerItem.IsInnate
      NewLayerItem.CountAsLayer = LayerItem.CountAsLayer
      NewLayerItem.IsFlexible = LayerItem.IsFlexible
      NewLayerItem.FootnoteSymbol = LayerItem.FootnoteSymbol
      TargetCopy.OrderedLayers.Add(NewLayerItem, itm.CollectionKey)
    Next i

    TargetCopy.UserOrderedLayers = UserOrderedLayers
    TargetCopy.LayerSeparator = LayerSeparator

    TargetCopy.ShieldItems = New SortedTraitCollection
    TargetCopy.ShieldArcs = New Collection
    For i = 1 To ShieldItems.Count
      TargetCopy.ShieldItems.Add(ShieldItems(i))
      ' ShieldArcs is read by each shield's key here.
      TargetCopy.ShieldArcs.Add(ShieldArcs(ShieldItems(i).CollectionKey), ShieldItems(i).CollectionKey)
    Next i

    Body.CopyTo(TargetCopy.Body)

    HitTable.CopyTo(TargetCopy.HitTable)

    BodyImage.CopyTo(TargetCopy.BodyImage)

  End Sub

  ''' <summary>
  ''' Builds each location's DR and DB display strings straight from OrderedLayers, in the user's
  ''' order. Layers are joined with LayerSeparator and each is tagged with its footnote letter.
  ''' CalcArmorValues is not used on this path.
  ''' </summary>
  Public Sub RebuildActiveArmorUserOrderedLayers()
    Dim OrderedArmor As Collection
    Dim layer, lastItemDeflectLayer, lastItemFortifyLayer As BodyItem.ArmorLayer
    Dim curIntDeflect As Integer
    Dim curIntFortify As Integer
    Dim i As Integer
    Dim StandardDR As Integer
    Dim StandardDB As Integer
    Dim ItmDR As String
    Dim ItmDB As String
    Dim curItm As GCATrait
    Dim NewArmorLayer As BodyItem.ArmorLayer
    Dim bgood As Boolean = True

    Dim LayerItem As LayerItem

    pUnstackedDeflectItems = False
    pUnstackedFortifyItems = False

    Dim curBodyItem As BodyItem = New BodyItem
    Dim t As GCATrait = New GCATrait
    NewArmorLayer = New BodyItem.ArmorLayer

    'Establish default DR/DB
    StandardDR = 0
    t = MyOwner.ItemByNameAndExt("DR", 1, 0)
    If t IsNot Nothing Then
      StandardDR = t.Score
    End If

    StandardDB = 0
    t = MyOwner.ItemByNameAndExt("DB", 1, 0)
    If t IsNot Nothing Then
      StandardDB = t.Score
    End If

    Dim prevDeflect As Integer
    Dim prevFortify As Integer

    'set up basic 
    bgood = True

    If (ArmorItems.Count = 0) Then
      bgood = False  ' we're not saving this armor profile if it is entirely empty and nothing can be added to it.
      If Not Me.AlwaysAutoCalcArmor Then Exit Sub
      bgood = True ' we're going to try to save it if the user always wants to auto calc
    End If

    For i = 1 To Body.Count
      curBodyItem = Body.Item(i)
      curBodyItem.Layers = 0
      curBodyItem.ArmorLayers = New Collection
      curBodyItem.WaitList = New Collection
      If bgood = True Then
        curBodyItem.Freeze = True
      Else
        curBodyItem.Freeze = False
      End If
    Next i

    Dim FootnoteSymbols As Collection = New Collection
    FootnoteSymbols.Add("A")
    FootnoteSymbols.Add("B")
    FootnoteSymbols.Add("C")
    FootnoteSymbols.Add("D")
    FootnoteSymbols.Add("E")
    FootnoteSymbols.Add("F")
    FootnoteSymbols.Add("G")
    FootnoteSymbols.Add("H")
    FootnoteSymbols.Add("I")
    FootnoteSymbols.Add("J")
    FootnoteSymbols.Add("K")
    FootnoteSymbols.Add("L")
    FootnoteSymbols.Add("M")
    FootnoteSymbols.Add("N")
    FootnoteSymbols.Add("O")
    FootnoteSymbols.Add("P")
    FootnoteSymbols.Add("Q")
    FootnoteSymbols.Add("R")
    FootnoteSymbols.Add("S")
    FootnoteSymbols.Add("T")
    FootnoteSymbols.Add("U")
    FootnoteSymbols.Add("V")
    FootnoteSymbols.Add("W")
    FootnoteSymbols.Add("X")
    FootnoteSymbols.Add("Y")
    FootnoteSymbols.Add("Z")
    Dim maxfootnotes As Integer = FootnoteSymbols.Count
    Dim ItemLocation As String

    ' save order of FormResult for post-processing of deflect and fortify rules.
    OrderedArmor = New Collection

    Dim ItemBelowDBMinimum As Boolean = False
    Dim LocationFoundForItem As Boolean
    Dim mult As Integer
    Dim ind As Integer

    ' only get the items that have a location and are currently active
    For i = 1 To OrderedLayers.Count

      LayerItem = OrderedLayers(i)
      t = LayerItem.Item
      ' Every layer is reset to a blank symbol; only those kept in OrderedArmor get a letter
      ' below.
      LayerItem.FootnoteSymbol = " "

      ' Equipment ignores the "inactive" tag here; other traits are skipped when it is non-blank.
      If t.ItemType <> TraitTypes.Equipment AndAlso Trim(t.TagItem("inactive").ToLower) <> "" Then
        Continue For
      End If

      ItemLocation = t.TagItem("charlocation")
      If ItemLocation = "" Then ItemLocation = t.TagItem("location")
      If ItemLocation <> "" Then
        ItmDR = t.TagItem("chardr")
        If ItmDR = "" Then
          ItmDR = t.TagItem("dr")
          If ItmDR = "" Then ItmDR = "0"
        End If
        ItmDB = t.TagItem("chardb")
        If ItmDB = "" Then
          ItmDB = t.TagItem("db")
          If ItmDB = "" Then ItmDB = "0"
        End If
        LocationFoundForItem = False
        ' Only items with a nonzero DR or DB enter OrderedArmor, so only they take footnote
        ' letters. OrderedLayers keys are unique, so these keys are too.
        If ItmDR <> "" AndAlso ItmDR <> "0" Then LocationFoundForItem = True
        If ItmDB <> "" AndAlso ItmDB <> "0" Then LocationFoundForItem = True
        If LocationFoundForItem = True Then
          ' we can have the same item apply overall DR and specific locations.
          OrderedArmor.Add(LayerItem, t.CollectionKey)
        End If
      Else

        ' Without a location, only the DR and DB stat traits take part, and they cover every
        ' location.
        If t.ItemType = TraitTypes.Stats Then
          If t.Name.ToUpper = "DR" Then
            ItmDR = t.Score.ToString
            If ItmDR <> "" AndAlso ItmDR <> "0" Then
              OrderedArmor.Add(LayerItem, t.CollectionKey)
            End If
          ElseIf t.Name.ToUpper = "DB" Then
            ItmDB = t.Score.ToString
            If ItmDB <> "" AndAlso ItmDB <> "0" Then
              OrderedArmor.Add(LayerItem, t.CollectionKey)
            End If
          End If
        End If
      End If

    Next i

    ' add all layers into all body items.
    For ItemIndex = 1 To OrderedArmor.Count

      LayerItem = OrderedArmor.Item(ItemIndex)

      If ItemIndex <= maxfootnotes Then
        LayerItem.FootnoteSymbol = CStr(FootnoteSymbols.Item(ItemIndex))
      Else
        ' Past 26 layers the letters repeat. Layer 27 gets mult 2 and ind 1, giving "AA". Layer 52
        ' gets ind 0, which is bumped to 26, giving "ZZ". Layer 53 starts again at "AAA".
        mult = Int((ItemIndex - 1) / maxfootnotes) + 1
        ind = ItemIndex Mod maxfootnotes
        If ind = 0 Then ind = maxfootnotes

        ItmDB = CStr(FootnoteSymbols.Item(ind))
        LayerItem.FootnoteSymbol = StrDup(mult, ItmDB)
      End If

    Next ItemIndex

    For h = 1 To OrderedArmor.Count

      LayerItem = OrderedArmor.Item(h)
      t = LayerItem.Item

      ItmDR = t.TagItem("chardr")
      If ItmDR = "" Then
        ItmDR = t.TagItem("dr")
        If ItmDR = "" Then ItmDR = "0"
      End If

      ItmDB = t.TagItem("chardb")
      If ItmDB = "" Then
        ItmDB = t.TagItem("db")
        If ItmDB = "" Then ItmDB = "0"
      End If

      prevDeflect = Val(t.TagItem("chardeflect"))
      prevFortify = Val(t.TagItem("charfortify"))

      ItemLocation = t.TagItem("charlocation")
      If ItemLocation = "" Then ItemLocation = t.TagItem("location")
      If ItemLocation <> "" Then
        Dim strings() As String
        ReDim strings(0)
        strings = modTools.ParseArray(ItemLocation, ",", ParserMatch.None)
        Dim ubnds As Integer = UBound(strings)

        ' pad the strings on the ItmDR values
        Dim stringsDR() As String
        ReDim stringsDR(0)
        Dim ubndsDR As Integer
        stringsDR = modTools.ParseArray(ItmDR, ",", ParserMatch.None)
        ubndsDR = UBound(stringsDR)
        ' Same pairing as the automatic path: a shorter DR or DB list repeats its last value for
        ' the remaining locations.
        If ubnds > ubndsDR Then
          ' pad the item out for applying overall DR/DB
          ReDim Preserve stringsDR(ubnds)
          For u = ubndsDR + 1 To ubnds
            stringsDR(u) = stringsDR(ubndsDR)
          Next u
        End If

        ' pad the strings on the ItmDB values
        Dim stringsDB() As String
        ReDim stringsDB(0)
        Dim ubndsDB As Integer
        stringsDB = modTools.ParseArray(ItmDB, ",", ParserMatch.None)
        ubndsDB = UBound(stringsDB)
        If ubnds > ubndsDB Then
          ' pad the item out for applying overall DR/DB
          ReDim Preserve stringsDB(ubnds)
          For u = ubndsDB + 1 To ubnds
            stringsDB(u) = stringsDB(ubndsDB)
          Next u
        End If
        For u = 1 To UBound(strings)
          For y = 1 To Body.Count
            curBodyItem = Body.Item(y)
            If modTools.InCat(strings(u), curBodyItem.Group) Then
              NewArmorLayer = New BodyItem.ArmorLayer
              NewArmorLayer.DR = stringsDR(u)
              NewArmorLayer.DB = stringsDB(u)
              NewArmorLayer.Deflect = prevDeflect
              NewArmorLayer.Fortify = prevFortify
              NewArmorLayer.ArmorItem = t

              NewArmorLayer.IsInnateDRValue = LayerItem.IsInnate
              NewArmorLayer.CountAsLayer = LayerItem.CountAsLayer
              NewArmorLayer.IsFlexible = LayerItem.IsFlexible
              NewArmorLayer.FootnoteSymbol = LayerItem.FootnoteSymbol

              ' Re-adding under the same key moves this item's layer to the top of the location.
              If curBodyItem.ArmorLayers.Contains(t.CollectionKey) = True Then
                curBodyItem.ArmorLayers.Remove(t.CollectionKey)
                curBodyItem.ArmorLayers.Add(NewArmorLayer, t.CollectionKey)
              Else
                curBodyItem.ArmorLayers.Add(NewArmorLayer, t.CollectionKey)
              End If

            End If
          Next y
        Next u
      Else
        If t.ItemType = TraitTypes.Stats Then
          If t.Name.ToUpper = "DR" Then
            ItmDR = t.Score.ToString
            For x = 1 To Body.Count
              curBodyItem = Body.Item(x)
              NewArmorLayer = New BodyItem.ArmorLayer
              NewArmorLayer.DR = ItmDR
              NewArmorLayer.DB = ItmDB
              NewArmorLayer.ArmorItem = t
              NewArmorLayer.IsInnateDRValue = LayerItem.IsInnate
              NewArmorLayer.CountAsLayer = LayerItem.CountAsLayer
              NewArmorLayer.IsFlexible = LayerItem.IsFlexible
              NewArmorLayer.FootnoteSymbol = LayerItem.FootnoteSymbol

              If curBodyItem.ArmorLayers.Contains(t.CollectionKey) = True Then
                curBodyItem.ArmorLayers.Remove(t.CollectionKey)
                curBodyItem.ArmorLayers.Add(NewArmorLayer, t.CollectionKey)
              Else
                curBodyItem.ArmorLayers.Add(NewArmorLayer, t.CollectionKey)
              End If

            Next x
          ElseIf t.Name.ToUpper = "DB" Then
            ItmDB = t.Score.ToString

            For x = 1 To Body.Count
              curBodyItem = Body.Item(x)
              NewArmorLayer = New BodyItem.ArmorLayer
              NewArmorLayer.DR = ItmDR
              NewArmorLayer.DB = ItmDB
              NewArmorLayer.ArmorItem = t
              NewArmorLayer.IsInnateDRValue = LayerItem.IsInnate
              NewArmorLayer.CountAsLayer = LayerItem.CountAsLayer
              NewArmorLayer.IsFlexible = LayerItem.IsFlexible
              NewArmorLayer.FootnoteSymbol = LayerItem.FootnoteSymbol

              If curBodyItem.ArmorLayers.Contains(t.CollectionKey) = True Then
                curBodyItem.ArmorLayers.Remove(t.CollectionKey)
                curBodyItem.ArmorLayers.Add(NewArmorLayer, t.CollectionKey)
              Else
                curBodyItem.ArmorLayers.Add(NewArmorLayer, t.CollectionKey)
              End If
            Next x

          End If
        End If
      End If

    Next h

    ' - loop through each body location, from the  top most layer identified at each location find the highest value of 
    '   deflect and fortify. Mark only those as active. If the top two layers conflict and do not allow stacking, mark as conflict.
    '   Several DRs with deflect or fortify are allowed. The char screen query this and ensure the user has a cloak and armor.
    For y = 1 To Body.Count
      curBodyItem = Body.Item(y)
      lastItemFortifyLayer = Nothing
      lastItemDeflectLayer = Nothing
      curIntDeflect = 0
      curIntFortify = 0

      curBodyItem.ThereAreUnstackedDeflectItems = False
      curBodyItem.ThereAreUnstackedFortifyItems = False

      For Each layer In curBodyItem.ArmorLayers

        If MyOwner.Settings.AllowStackingDeflect = True Then
          layer.ApplyThisDeflect = True
        Else
          layer.ApplyThisDeflect = False ' make sure that we set this to false because otherwise it may contain an old value
          ' first, ensure that we assign only one deflect layer to apply (and mark others as inactive due to conflict)

          If layer.Deflect > 0 AndAlso curIntDeflect > 0 Then
            ' we need to apply unstacked deflect rule and only the greatest deflect applies in total
            curBodyItem.ThereAreUnstackedDeflectItems = True
            pUnstackedDeflectItems = True
          End If

          If layer.Deflect > curIntDeflect Then
            curIntDeflect = layer.Deflect
            lastItemDeflectLayer = layer
          End If
        End If

        If MyOwner.Settings.AllowStackingFortify = True Then
          layer.ApplyThisFortify = True
        Else
          layer.ApplyThisFortify = False ' make sure that we set this to false because otherwise it may contain an old value
          ' first, ensure that we assign only one fortify layer to apply (and mark others as inactive due to conflict)
          If layer.Fortify > 0 AndAlso curIntFortify > 0 Then
            ' we need to apply unstacked fortify rule and only the greatest fortify applies in total
            curBodyItem.ThereAreUnstackedFortifyItems = True
            pUnstackedFortifyItems = True
          End If
          If layer.Fortify > curIntFortify Then
            curIntFortify = layer.Fortify
            lastItemFortifyLayer = layer
          End If
        End If
      Next layer

      If curIntDeflect > 0 AndAlso lastItemDeflectLayer IsNot Nothing Then lastItemDeflectLayer.ApplyThisDeflect = True
      If curIntFortify > 0 AndAlso lastItemFortifyLayer IsNot Nothing Then lastItemFortifyLayer.ApplyThisFortify = True
    Next y

    For Q = 1 To Body.Count
      curBodyItem = Body.Item(Q)
      curBodyItem.DR = ""
      curBodyItem.DB = ""
      curBodyItem.Layers = 0

      ' The base DR/DB starts the string unless it is "0".
      If curBodyItem.BaseDR <> "0" Then curBodyItem.DR = curBodyItem.BaseDR
      If curBodyItem.BaseDB <> "0" Then curBodyItem.DB = curBodyItem.BaseDB
      Dim tmpDeflect As String
      Dim tmpFortify As String
      Dim DRFootnote As Boolean
      Dim DBFootnote As Boolean

      For Each layer In curBodyItem.ArmorLayers
        DRFootnote = False
        DBFootnote = False

        tmpDeflect = layer.DB
        ' A layer whose deflect is not the one applied has it subtracted from its DB, and its
        ' footnote gets "s", as in "[As]". Fortify does the same to DR.
        If layer.Deflect > 0 Then
          If layer.ApplyThisDeflect = True Then
            ' do not alter DB
          Else
            ' only apply it if we're not inchange of the deflect
            If layer.DB.Trim = "" Then layer.DB = "0"
            tmpDeflect = modHelperFunctions.SubtractFromDB(layer.DB, layer.Deflect)
            DBFootnote = True
          End If
        End If

        tmpFortify = layer.DR
        If layer.Fortify > 0 Then
          If layer.ApplyThisFortify = True Then
            ' do not alter DR
          Else
            ' only apply it if we're not inchange of the fortify
            If layer.DR.Trim = "" Then layer.DR = "0"
            tmpFortify = modHelperFunctions.SubtractFromDR(layer.DR, layer.Fortify)
            DRFootnote = True
          End If
        End If

        ' A layer with DR "0" adds nothing to the DR text, but its footnote still lands on it.
        ' Example: base DR 2, a flexible layer 4 as A, then a DB-only layer B gives "2+4*[A][B]".
        If layer.DR <> "0" Then
          If curBodyItem.DR = "" Then
            curBodyItem.DR = tmpFortify
          Else
            curBodyItem.DR = curBodyItem.DR & LayerSeparator & tmpFortify
          End If
        End If

        If layer.DB <> "0" Then
          If curBodyItem.DB = "" Then
            curBodyItem.DB = tmpDeflect
          Else
            curBodyItem.DB = curBodyItem.DB & LayerSeparator & tmpDeflect
          End If
        End If


        ' only show this layer on the body item on the sheet if it counts as a  layer
        If layer.CountAsLayer = True Then
          curBodyItem.Layers = curBodyItem.Layers + 1
        End If

        ' make sure we're not adding the * with flexible groups
        If layer.IsFlexible Then
          ' The "*" goes on the whole string so far, right after this layer's value and before its
          ' footnote.
          If layer.DR.EndsWith("*") Then
            ' do not add the * to the end
          Else
            curBodyItem.DR = curBodyItem.DR & "*"
          End If
        End If

        If layer.FootnoteSymbol <> "" Then
          curBodyItem.DR = curBodyItem.DR & "[" & layer.FootnoteSymbol
          If DRFootnote Then
            curBodyItem.DR = curBodyItem.DR & "s"
          End If
          curBodyItem.DR = curBodyItem.DR & "]"
          If layer.DB <> "0" Then
            curBodyItem.DB = curBodyItem.DB & "[" & layer.FootnoteSymbol
            If DBFootnote Then
              curBodyItem.DB = curBodyItem.DB & "s"
            End If
            curBodyItem.DB = curBodyItem.DB & "]"
          End If
        End If
      Next layer

      ' An empty result becomes "0".
      If curBodyItem.DR = "" Then curBodyItem.DR = "0"
      If curBodyItem.DB = "" Then curBodyItem.DB = "0"

    Next Q

    ' now loop through and set the waitlist to not occur with this one.
    For Q = 1 To Body.Count()
      curBodyItem = Body.Item(Q)
      curBodyItem.WaitList = New Collection
    Next Q

  End Sub

  ''' <summary>
  ''' There are two paths. User-ordered layers build DR/DB display strings layer by layer. Otherwise
  ''' layers are stacked here and then totalled by CalcArmorValues.
  ''' </summary>
  Public Sub RebuildActiveArmorParts()
    ' Implement Unstacked Deflect and Fortify rules.

    If UserOrderedLayers = True Then
      RebuildActiveArmorUserOrderedLayers()
      Exit Sub
    End If

    Dim layer, lastItemDeflectLayer, lastItemFortifyLayer As BodyItem.ArmorLayer
    Dim curIntDeflect As Integer
    Dim curIntFortify As Integer
    Dim i As Integer
    Dim StandardDR As Integer
    Dim StandardDB As Integer
    Dim ItmDR As String
    Dim ItmDB As String
    Dim ItemLocation As String
    Dim curItm As GCATrait
    Dim NewArmorLayer As BodyItem.ArmorLayer
    Dim curBodyItem As BodyItem
    Dim ShieldBonus As Integer
    Dim bgood As Boolean = True

    ' These load-out flags are reset here and then set by any location, so one conflict anywhere
    ' turns them on.
    pUnstackedDeflectItems = False
    pUnstackedFortifyItems = False

    curBodyItem = New BodyItem
    curItm = New GCATrait
    NewArmorLayer = New BodyItem.ArmorLayer

    'Establish default DR/DB
    StandardDR = 0
    curItm = MyOwner.ItemByNameAndExt("DR", 1, 0)
    If curItm IsNot Nothing Then
      StandardDR = curItm.Score
    End If

    StandardDB = 0
    curItm = MyOwner.ItemByNameAndExt("DB", 1, 0)
    If curItm IsNot Nothing Then
      StandardDB = curItm.Score
    End If

    Dim prevDeflect As Integer
    Dim prevFortify As Integer

    'set up basic 
    bgood = True


    If (ArmorItems.Count = 0) Then
      bgood = False  ' we're not saving this armor profile if it is entirely empty and nothing can be added to it.
      ' With no armor items and AlwaysAutoCalcArmor off, the body keeps its previous layers and DR
      ' strings, and pShieldDB keeps its old value. Only the unstacked flags have been reset.
      If Not Me.AlwaysAutoCalcArmor Then Exit Sub
      bgood = True ' we're going to try to save it if the user always wants to auto calc
    End If

    For i = 1 To Body.Count
      curBodyItem = Body.Item(i)
      curBodyItem.Layers = 0
      curBodyItem.ArmorLayers = New Collection
      curBodyItem.WaitList = New Collection
      ' Each location starts with two unkeyed layers: its own base DR/DB, then the character-wide
      ' DR and DB stats. They always sit below the keyed layers and are never replaced by them.
      NewArmorLayer = New BodyItem.ArmorLayer
      NewArmorLayer.DR = curBodyItem.BaseDR
      NewArmorLayer.DB = curBodyItem.BaseDB
      NewArmorLayer.ArmorItem.Name = "_Base DR/DB"
      NewArmorLayer.IsInnateDRValue = True
      curBodyItem.ArmorLayers.Add(NewArmorLayer)

      NewArmorLayer = New BodyItem.ArmorLayer
      NewArmorLayer.DR = StandardDR
      NewArmorLayer.DB = StandardDB
      NewArmorLayer.ArmorItem.Name = "_Bonus DR/DB"
      NewArmorLayer.IsInnateDRValue = True
      curBodyItem.ArmorLayers.Add(NewArmorLayer)

      If bgood = True Then curBodyItem.Freeze = True Else curBodyItem.Freeze = False

    Next i

    For i = 1 To MyOwner.Items.Count

      curItm = MyOwner.Items.Item(i)

      ' Any non-blank "inactive" tag skips the trait. Non-equipment traits with a location become
      ' innate layers. The first one matching a location wins, because existing keys are not
      ' replaced here.
      If curItm.ItemType <> TraitTypes.Equipment Then

        ' let's quickly get the shield bonus total
        If Trim(curItm.TagItem("inactive").ToLower) = "" Then

          ItmDR = curItm.TagItem("chardr")
          If ItmDR = "" Then
            ItmDR = curItm.TagItem("dr")
            If ItmDR = "" Then ItmDR = "0"
          End If

          ItmDB = curItm.TagItem("chardb")

          If ItmDB = "" Then
            ItmDB = curItm.TagItem("db")
            If ItmDB = "" Then ItmDB = "0"
          End If

          'NOTE: we do NOT need to worry about inactive items providing their db bonus - only active items do. This is unnecessary
          ' and confusing complexity that is hard to track... so we will not do it.

          ItemLocation = curItm.TagItem("charlocation")
          If ItemLocation = "" Then ItemLocation = curItm.TagItem("location")

          If ItemLocation <> "" Then

            Dim strings() As String
            ReDim strings(0)
            strings = modTools.ParseArray(ItemLocation, ",", ParserMatch.None)

            For Q = 1 To UBound(strings)
              For p = 1 To Body.Count
                curBodyItem = Body.Item(p)
                If modTools.InCat(strings(Q), curBodyItem.Group) Then
                  NewArmorLayer = New BodyItem.ArmorLayer
                  NewArmorLayer.DR = ItmDR
                  NewArmorLayer.DB = ItmDB
                  NewArmorLayer.ArmorItem = curItm
                  NewArmorLayer.IsInnateDRValue = True
                  If curBodyItem.ArmorLayers.Contains(curItm.CollectionKey) = False Then
                    curBodyItem.ArmorLayers.Add(NewArmorLayer, curItm.CollectionKey)
                  End If
                End If
              Next p
            Next Q

          Else
            ' A trait without a location adds its DB to the shield total rather than to any body
            ' location. Armor items are counted in the armor-items loop below.
            If Not ArmorItems.Contains(curItm.CollectionKey) Then ShieldBonus = ShieldBonus + CDbl(ItmDB)
          End If
        End If

      End If

    Next i

    ' Items later in ArmorItems sit above earlier ones. If an item matches the same location
    ' through two location names, the later entry replaces the earlier one. Being re-added, it
    ' moves to the top of that location's layers, and Layers counts it only once.
    For r = 1 To ArmorItems.Count ' iterate through the armor collection - these may be equipment or non-equipment stat lines

      curItm = ArmorItems.Item(r)
      ItmDR = curItm.TagItem("chardr")

      If ItmDR = "" Then
        ItmDR = curItm.TagItem("dr")
        If ItmDR = "" Then ItmDR = "0"
      End If

      ItmDB = curItm.TagItem("chardb")
      If ItmDB = "" Then
        ItmDB = curItm.TagItem("db")
        If ItmDB = "" Then ItmDB = "0"
      End If

      prevDeflect = Val(curItm.TagItem("chardeflect"))
      prevFortify = Val(curItm.TagItem("charfortify"))

      ItemLocation = curItm.TagItem("charlocation")
      If ItemLocation = "" Then ItemLocation = curItm.TagItem("location")
      If ItemLocation <> "" Then
        Dim strings() As String
        ReDim strings(0)
        strings = modTools.ParseArray(ItemLocation, ",", ParserMatch.None)
        Dim ubnds As Integer = UBound(strings)

        ' pad the strings on the ItmDR values
        Dim stringsDR() As String
        ReDim stringsDR(0)
        Dim ubndsDR As Integer
        stringsDR = modTools.ParseArray(ItmDR, ",", ParserMatch.None)
        ubndsDR = UBound(stringsDR)
        ' Location and DR lists pair by position, and a shorter DR list repeats its last value.
        ' Example: location "torso,arms" with DR "6" gives both 6, while "torso,arms,legs" with DR
        ' "6,3" gives legs 3.
        If ubnds > ubndsDR Then
          ' pad the item out for applying overall DR/DB
          ReDim Preserve stringsDR(ubnds)
          For Q = ubndsDR + 1 To ubnds
            stringsDR(Q) = stringsDR(ubndsDR)
          Next Q
        End If

        ' pad the strings on the ItmDB values
        Dim stringsDB() As String
        ReDim stringsDB(0)
        Dim ubndsDB As Integer
        stringsDB = modTools.ParseArray(ItmDB, ",", ParserMatch.None)
        ubndsDB = UBound(stringsDB)
        If ubnds > ubndsDB Then
          ' pad the item out for applying overall DR/DB
          ReDim Preserve stringsDB(ubnds)
          For Q = ubndsDB + 1 To ubnds
            stringsDB(Q) = stringsDB(ubndsDB)
          Next Q
        End If

        For Q = 1 To UBound(strings)
          For p = 1 To Body.Count
            curBodyItem = Body.Item(p)
            If modTools.InCat(strings(Q), curBodyItem.Group) Then
              NewArmorLayer = New BodyItem.ArmorLayer
              NewArmorLayer.DR = stringsDR(Q)
              NewArmorLayer.DB = stringsDB(Q)
              NewArmorLayer.Deflect = prevDeflect
              NewArmorLayer.Fortify = prevFortify
              NewArmorLayer.ArmorItem = curItm
              If curBodyItem.ArmorLayers.Contains(curItm.CollectionKey) = True Then
                curBodyItem.ArmorLayers.Remove(curItm.CollectionKey)
                curBodyItem.ArmorLayers.Add(NewArmorLayer, curItm.CollectionKey)
              Else
                curBodyItem.ArmorLayers.Add(NewArmorLayer, curItm.CollectionKey)
                curBodyItem.Layers = curBodyItem.Layers + 1
              End If
            End If
          Next p
        Next Q
      Else

        ' An armor item without a location likewise adds its DB to the shield total, which ends up
        ' in ShieldDB.
        ShieldBonus = ShieldBonus + CDbl(ItmDB)

      End If
    Next r

    ' - loop through each body location, from the  top most layer identified at each location find the highest value of 
    '   deflect and fortify. Mark only those as active. If the top two layers conflict and do not allow stacking, mark as conflict.
    '   Several DRs with deflect or fortify are allowed. The char screen query this and ensure the user has a cloak and armor.
    For i = 1 To Body.Count
      curBodyItem = Body.Item(i)
      lastItemFortifyLayer = Nothing
      lastItemDeflectLayer = Nothing
      curIntDeflect = 0
      curIntFortify = 0

      curBodyItem.ThereAreUnstackedDeflectItems = False
      curBodyItem.ThereAreUnstackedFortifyItems = False

      ' Layers are scanned bottom to top. With stacking off, only the layer with the strictly
      ' highest deflect or fortify applies, so on a tie the lower layer wins. Any positive value
      ' after an earlier positive one sets the unstacked flags, even when it is smaller.
      For Each layer In curBodyItem.ArmorLayers


        If MyOwner.Settings.AllowStackingDeflect = True Then
          layer.ApplyThisDeflect = True
        Else
          layer.ApplyThisDeflect = False ' make sure that we set this to false because otherwise it may contain an old value
          ' first, ensure that we assign only one deflect layer to apply (and mark others as inactive due to conflict)

          If layer.Deflect > 0 AndAlso curIntDeflect > 0 Then
            ' we need to apply unstacked deflect rule and only the greatest deflect applies in total
            curBodyItem.ThereAreUnstackedDeflectItems = True
            pUnstackedDeflectItems = True
          End If

          If layer.Deflect > curIntDeflect Then
            curIntDeflect = layer.Deflect
            lastItemDeflectLayer = layer
          End If
        End If

        If MyOwner.Settings.AllowStackingFortify = True Then
          layer.ApplyThisFortify = True
        Else
          layer.ApplyThisFortify = False ' make sure that we set this to false because otherwise it may contain an old value
          ' first, ensure that we assign only one fortify layer to apply (and mark others as inactive due to conflict)
          If layer.Fortify > 0 AndAlso curIntFortify > 0 Then
            ' we need to apply unstacked fortify rule and only the greatest fortify applies in total
            curBodyItem.ThereAreUnstackedFortifyItems = True
            pUnstackedFortifyItems = True
          End If
          If layer.Fortify > curIntFortify Then
            curIntFortify = layer.Fortify
            lastItemFortifyLayer = layer
          End If
        End If

      Next layer

      ' The winner is only marked after the scan, because ApplyThisDeflect was cleared on every
      ' layer during it.
      If curIntDeflect > 0 AndAlso lastItemDeflectLayer IsNot Nothing Then lastItemDeflectLayer.ApplyThisDeflect = True
      If curIntFortify > 0 AndAlso lastItemFortifyLayer IsNot Nothing Then lastItemFortifyLayer.ApplyThisFortify = True

    Next i

    ' update shield DB
    pShieldDB = ShieldBonus

    CalcArmorValues() ' now calc the net values on the items.

    Return

  End Sub

  Public Sub CalcArmorValues()
    Dim curbodyitem As New BodyItem
    Dim curItm As New GCATrait
    Dim curLayer As New BodyItem.ArmorLayer
    Dim num As Integer
    Dim ndr As String
    Dim flex As Boolean
    Dim j As Integer

    Dim i As Integer

    Dim ndtvalue As BodyItem.ArmorValue
    Dim dromit As Collection
    Dim dlist(0) As String
    Dim ddelim As String = ""
    Dim alllayersflexible As Boolean = True
    Dim hasnoninnate As Boolean = False
    Dim stemp As String
    Dim dfound As String
    Dim iDR As Integer
    Dim dri As Object
    Dim outstr As Object

    ' Next loop through all the body parts to determine active DR & DB
    For i = 1 To Body.Count

      curbodyitem = Body.Item(i)
      alllayersflexible = True
      hasnoninnate = False

      ' identify all the DR types in all the layers
      dromit = New Collection
      For Each curLayer In curbodyitem.ArmorLayers

        ' Check to see if the DR is flagged as flexible...
        ndr = curLayer.DR.Trim
        curLayer.NewDRValues.Clear() ' clear out the values cause we're going to calculate them now.
        flex = False
        curLayer.WaitListed = False ' the LayerProcess routine now handles marking waitlists.

        ' A trailing "*" marks a flexible layer. It is stripped before parsing, and the flag is
        ' kept on the layer.
        If ndr.EndsWith("*") Then
          flex = True
          curLayer.IsFlexible = True
          ndr = RemoveFromEnd(ndr, "*", True)
        End If

        ' Innate layers have no say in the flexible mark. The "*" is only added when every
        ' non-innate layer is flexible.
        If curLayer.IsInnateDRValue = True Then
          ' do nothing. This entire set of layers are the result of innate DR which counts as the default DR and does not need to be printed out on the character sheet.
        Else
          hasnoninnate = True
          If curLayer.IsFlexible = False Then alllayersflexible = False
        End If

        ' Each "/"-separated piece is split at its first non-digit, so "2cr" yields DR "2" and
        ' damage type "cr".
        If (InStr(ndr, "/") > 0) Then
          ReDim dlist(0)
          dlist = ParseArray(ndr, "/", ParserMatch.None)
          For j = 1 To UBound(dlist)
            dri = dlist(j)
            If dri.Trim <> "" Then
              num = modTools.FirstNonNumeric(dri, 1)
              If num > 0 Then
                stemp = Left(dri, num - 1).Trim
                dfound = Mid(dri, num).Trim
              Else
                stemp = dri
                dfound = ""
              End If
              ndtvalue = New BodyItem.ArmorValue
              ndtvalue.DR = stemp
              ndtvalue.DamageType = dfound
              ' A damage type repeated within one layer is renamed before it is added. A second
              ' untyped value becomes "[note]", then "[note1]", and so on. A typed one gets "?"
              ' appended until the name is unused.
              If curLayer.NewDRValues.ContainsKey(ndtvalue.CollectionKey()) Then
                ' major problem. The <undefined> damage type appears twice.
                ' duplicate entry
                If dfound = "" Then
                  iDR = 0 ' add an undefined value to it.
                  dfound = "[note]"
                  Do While curLayer.NewDRValues.ContainsKey(dfound)
                    iDR = iDR + 1
                    dfound = "[note" & iDR & "]"
                  Loop
                Else
                  ' simply add a ? to the end of the damage type
                  dfound = dfound & "?"
                  Do While curLayer.NewDRValues.ContainsKey(dfound)
                    dfound = dfound & "?"
                  Loop
                End If
                ndtvalue.DamageType = dfound
              End If
              curLayer.NewDRValues.Add(ndtvalue.CollectionKey(), ndtvalue)
            End If
          Next j
        Else
          ' no list of damage types. Just a single DR value. Find the <undefined> type
          num = modTools.FirstNonNumeric(ndr, 1)
          If num > 0 Then
            stemp = Left(ndr, num - 1).Trim
            dfound = Mid(ndr, num).Trim
          Else
            stemp = ndr
            dfound = ""
          End If
          ndtvalue = New BodyItem.ArmorValue
          ndtvalue.DR = stemp
          ndtvalue.DamageType = dfound
          curLayer.NewDRValues.Add(ndtvalue.CollectionKey(), ndtvalue)
        End If

        ' Now identify all the damage types we're going to have to add up.
        For Each kvp As KeyValuePair(Of String, BodyItem.ArmorValue) In curLayer.NewDRValues
          If dromit.Contains(kvp.Key) = False Then
            dromit.Add(kvp.Key, kvp.Key)
          End If
        Next kvp

      Next curLayer

      ' Now output each value we need to determine.
      ' If the item does not cover a damage type, just add it in.
      ' If the item does not cover damage types directly, we have to manually calculate the DR from "last" cummulative.

      If Not hasnoninnate Then
        ' A location covered only by innate layers never gets the flexible "*".
        alllayersflexible = False
      End If

      ' includes DR/DB header values, otherwise it is the cumulative DR at the prior layer. 
      Dim outDRs As New Dictionary(Of String, BodyItem.ArmorValue)
      ' For each damage type seen in any layer, every layer adds its own value for that type. A
      ' layer that lists no such type adds its untyped value instead. The untyped total itself
      ' only sums untyped values. Example: layers "4" and "2/5cr" give 6 untyped and 4+5=9 against
      ' cr.
      For Each dri In dromit

        For Each curLayer In curbodyitem.ArmorLayers

          If curLayer.NewDRValues.ContainsKey(dri) Then
            ndtvalue = curLayer.NewDRValues.Item(dri)
            iDR = Val(ndtvalue.DR)

          Else
            If dri = "" Then
              iDR = 0
            Else
              ' This layer does not cover this damage type. 
              If curLayer.NewDRValues.ContainsKey("") Then
                ndtvalue = curLayer.NewDRValues.Item("")
                iDR = Val(ndtvalue.DR)
              Else
                iDR = 0
              End If
            End If
          End If

          ' Zero contributions are skipped, so a type whose total stays zero never reaches the
          ' output. When nothing remains, the location shows "0".
          If iDR <> 0 Then

            ' now we're going to go through and do a running total of the DR, but apply the unstacked rules
            If outDRs.ContainsKey(dri) Then
              ndtvalue = outDRs.Item(dri)
              num = Val(ndtvalue.DR)
              num = num + iDR
              ndtvalue.DR = num.ToString
            Else
              ndtvalue = New BodyItem.ArmorValue
              ndtvalue.DR = iDR.ToString
              ndtvalue.DamageType = dri
              outDRs.Add(ndtvalue.CollectionKey, ndtvalue)
            End If

          End If

        Next curLayer

      Next dri

      ' Output upper layer.
      outstr = ""
      For Each kvp As KeyValuePair(Of String, BodyItem.ArmorValue) In outDRs
        ndtvalue = kvp.Value
        outstr = outstr & ndtvalue.DR & ndtvalue.DamageType & "/"
      Next kvp

      ' clean up last delimiter
      outstr = RemoveFromEnd(outstr, "/", True)

      If outstr = "" Then outstr = "0"

      If alllayersflexible Then
        outstr = outstr & "*"
      End If

      ' Add the footnote about unstacked fortify items if they are needed.
      If curbodyitem.ThereAreUnstackedFortifyItems Then
        ' Only fortify is footnoted here. An unstacked deflect is reported through the body item
        ' and load-out flags but not in this string.
        outstr = outstr & " [s]"
      End If

      ' This routine rewrites only DR; it never touches the body item's DB.
      curbodyitem.DR = outstr

    Next i


  End Sub

  ''' <summary>
  ''' Facings are 1 left flank, 2 left front, 3 center front, 4 right front, 5 right flank and 6
  ''' rear, as XMLWrite names them. A left-arm shield covers 1-4, a right-arm shield 2-5, and a back
  ''' shield only 6. Arcs stored as "None" or any other text add nothing. Each facing keeps the
  ''' highest DB covering it.
  ''' </summary>
  Public Sub RebuildActiveShields()

    Dim curItem As GCATrait
    Dim i As Integer
    Dim j As Integer
    Dim shielddb As Integer
    Dim shieldloc As String

    ' Facings, mask, overlap flag and bonus are rebuilt from scratch, so facing values read from
    ' XML are replaced on the next rebuild.
    ClearFacings()
    pActiveDefenseDBBonus = 0

    For i = 1 To ShieldItems.Count

      curItem = ShieldItems(i)

      ' Only "chardb" is read here; Val gives 0 when it is empty.
      shielddb = Val(curItem.TagItem("chardb"))

      If ShieldArcs.Contains(curItem.CollectionKey) Then
        shieldloc = ShieldArcs(curItem.CollectionKey).ToString.ToLower

        Select Case shieldloc
          Case "left arm"
            For j = 1 To 4
              ' Overlap is only flagged when a facing already holds a nonzero DB. Example: left
              ' arm DB 2 then right arm DB 3 gives facings 2,3,3,3,3,0, mask "+++++-", overlap
              ' True and active defense bonus 3.
              If pFacingDB(j) <> 0 Then pOverlappingShieldArcs = True
              If shielddb > pFacingDB(j) Then pFacingDB(j) = shielddb
              ' The Mid$ statement overwrites one character in place; ClearFacings has just reset
              ' the mask to six characters.
              Mid$(pHexMask, j, 1) = "+"
            Next j
            ' Only arm shields feed the active defense bonus, and only the largest one, not the
            ' sum.
            If shielddb > pActiveDefenseDBBonus Then
              pActiveDefenseDBBonus = shielddb
            End If
          Case "right arm"
            For j = 2 To 5
              If pFacingDB(j) <> 0 Then pOverlappingShieldArcs = True
              If shielddb > pFacingDB(j) Then pFacingDB(j) = shielddb
              Mid$(pHexMask, j, 1) = "+"
            Next j
            If shielddb > pActiveDefenseDBBonus Then
              pActiveDefenseDBBonus = shielddb
            End If
          Case "back"
            For j = 6 To 6
              If pFacingDB(j) <> 0 Then pOverlappingShieldArcs = True
              If shielddb > pFacingDB(j) Then pFacingDB(j) = shielddb
              Mid$(pHexMask, j, 1) = "+"
            Next j
        End Select
      End If

    Next i

  End Sub

  ''' <summary>
  ''' True if the item or any ancestor up the ParentKey chain is in Items, so children of a listed
  ''' container count as included.
  ''' </summary>
  Public Function ContainsItemOrParent(ByVal curItem As GCATrait) As Boolean
    Dim parItem As GCATrait

    ' first look for this item
    If Items.Contains(curItem.CollectionKey) Then Return True

    ' next walk up the parent chain to determine if it has a locator parent, which means
    ' we add it.
    If curItem.ParentKey <> "" Then
      parItem = MyOwner.Items.Item(curItem.ParentKey)
      If parItem IsNot Nothing Then
        Return Me.ContainsItemOrParent(parItem)
      End If
    End If

    ' if we've exhausted all options, this is not recorded.
    Return False
  End Function

  ''' <summary>
  ''' Removes the item from the armor lists but not from Items, so it still counts for weight.
  ''' </summary>
  Public Sub ArmorItemsRemove(ByVal ItemCollectionKey As String)
    If ShieldItems.Contains(ItemCollectionKey) Then
      ShieldItems.Remove(ItemCollectionKey)
      ShieldArcs.Remove(ItemCollectionKey)
    End If
    If ArmorItems.Contains(ItemCollectionKey) Then
      ArmorItems.Remove(ItemCollectionKey)
    End If
    If OrderedLayers.Contains(ItemCollectionKey) Then
      OrderedLayers.Remove(ItemCollectionKey)
    End If
    Call Calculate()
  End Sub

  Public Sub ArmorItemsAdd(ByVal newItem As GCATrait)
    If ArmorItems.Contains(newItem.CollectionKey) Then
    Else
      ArmorItems.Add(newItem)
    End If
    If ShieldItems.Contains(newItem.CollectionKey) Then
    Else
      ' Only items with a "db" tag become shields. They start with arc "None", so they add no
      ' facing DB until ChangeShieldArc assigns one. ShieldArcs gets an entry under the same key
      ' whenever ShieldItems does, and the removal paths drop both together.
      If newItem.TagItem("db") <> "" Then 'value will drive db value updates for layers
        ShieldItems.Add(newItem)
        ShieldArcs.Add("None", newItem.CollectionKey)
      End If
    End If

    If Me.UserOrderedLayers Then
      If OrderedLayers.Contains(newItem.CollectionKey) Then
      Else
        Dim LayerItem As LayerItem

        Dim ItemLocation As String
        ItemLocation = newItem.TagItem("charlocation")
        If ItemLocation = "" Then ItemLocation = newItem.TagItem("location")
        ' Only items with a location get an ordered layer. It is flagged flexible when "chardr"
        ' ends with "*".
        If ItemLocation <> "" Then
          LayerItem = New LayerItem
          LayerItem.Item = newItem
          If newItem.TagItem("chardr").EndsWith("*") Then LayerItem.IsFlexible = True
          OrderedLayers.Add(LayerItem, newItem.CollectionKey)
          ' Charform is already set up at this point to recalc directly from the ordered layer settings.
        End If
      End If
    End If

    Call Calculate()

  End Sub

  ''' <summary>
  ''' Walks every item and its descendants, collecting each one with "chardr" or "chardb" once, in
  ''' discovery order.
  ''' </summary>
  Public Function AllPossibleArmorItems() As Collection
    Dim curItem As GCATrait
    Dim LoadOutItems As Collection = New Collection

    For i = 1 To Items.Count

      curItem = Items(i)
      AllPossibleArmorItemsItemAdd(curItem, LoadOutItems)

    Next i

    Return LoadOutItems
  End Function

  Private Sub AllPossibleArmorItemsItemAdd(ByVal curItem As GCATrait, ByVal LoadOutItems As Collection)
    Dim curDrItem As GCATrait
    If (curItem.TagItem("chardr") <> "") OrElse (curItem.TagItem("chardb") <> "") Then
      If LoadOutItems.Contains(curItem.CollectionKey) Then
      Else
        LoadOutItems.Add(curItem, curItem.CollectionKey)
      End If
    End If

    ' handle children.
    Dim strChildList As String = Trim(curItem.ChildKeys(False))
    If strChildList <> "" Then

      Dim strings() As String
      ReDim strings(0)
      strings = modTools.ParseArray(strChildList, ",", ParserMatch.None)

      For u = 1 To UBound(strings)
        curDrItem = MyOwner.Items.Item(strings(u))
        If curDrItem IsNot Nothing Then
          AllPossibleArmorItemsItemAdd(curDrItem, LoadOutItems)
        End If
      Next u
    End If

  End Sub

  ''' <summary>
  ''' True if the item or any descendant is an armor item.
  ''' </summary>
  Public Function ItemOrChildProvidesProtection(ByVal curItem As GCATrait) As Boolean

    Dim curDrItem As GCATrait
    Dim haschild As Boolean = False

    If Me.ArmorItems.Contains(curItem.CollectionKey) Then Return True

    ' handle children.
    Dim strChildList As String = Trim(curItem.ChildKeys(False))
    If strChildList <> "" Then

      Dim strings() As String
      ReDim strings(0)
      strings = modTools.ParseArray(strChildList, ",", ParserMatch.None)

      For u = 1 To UBound(strings)
        curDrItem = MyOwner.Items.Item(strings(u))
        If curDrItem IsNot Nothing Then
          haschild = ItemOrChildProvidesProtection(curDrItem)
          If haschild = True Then Return True
        End If
      Next u
    End If

    Return False

  End Function

  Public Sub AddItem(ByVal AddItem As GCATrait)
    If Items.Contains(AddItem.CollectionKey) Then
    Else
      Items.Add(AddItem)
    End If
    Call Calculate()
  End Sub

  Public Sub RemoveItem(ByVal RemoveItem As GCATrait)
    If ShieldItems.Contains(RemoveItem.CollectionKey) Then
      ShieldItems.Remove(RemoveItem.CollectionKey)
      ShieldArcs.Remove(RemoveItem.CollectionKey)
    End If
    If ArmorItems.Contains(RemoveItem.CollectionKey) Then
      ArmorItems.Remove(RemoveItem.CollectionKey)
    End If
    If Items.Contains(RemoveItem.CollectionKey) Then
      Items.Remove(RemoveItem.CollectionKey)
    End If
    If OrderedLayers.Contains(RemoveItem.CollectionKey) Then
      OrderedLayers.Remove(RemoveItem.CollectionKey)
    End If

    Call Calculate()
  End Sub

  Private Function XMLReadOrderedLayers(ByVal Reader As System.Xml.XmlReader) As Boolean
    Dim count As Integer
    Dim newLayer As LayerItem
    Dim ok As Boolean
    Dim strCount As String = ""

    OrderedLayers = New Collection

    If Me.UserOrderedLayers = False Then Return True

    count = 0
    ok = True
    strCount = Reader.GetAttribute("count")
    count = Val(strCount)
    ' A zero or missing count leaves the ordered layers empty without reading further.
    If count = 0 Then Return True

    Reader.MoveToElement()
    Do While Reader.Read

      Select Case Reader.NodeType

        Case XmlNodeType.Element

          Select Case Reader.Name
            Case "layeritem"

              newLayer = New LayerItem
              ok = newLayer.XMLRead(Reader, MyOwner)

              If ok = True Then ' will only be false if input file missconstructed or owner isn't set as needed in XMLRead
                OrderedLayers.Add(newLayer, newLayer.Item.CollectionKey)
              End If

          End Select

        Case XmlNodeType.EndElement
          Select Case Reader.Name
            Case "orderedlayers"
              Exit Do
          End Select
      End Select

    Loop

    Return True

  End Function

  Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
    Dim curTitle As String = ""
    Dim curcount As Integer = 0
    Dim curItem As GCATrait
    Dim ItemCollection As Collection
    Dim itm As String
    Dim strCount As String = ""
    Dim curShieldArc As Collection

    ' Collections are added to, not cleared, so this expects a freshly built load-out. Nothing is
    ' recalculated after reading; the stored weight, shield DB and facings stand until Calculate
    ' runs.
    Do While Reader.Read()

      Select Case Reader.NodeType

        Case XmlNodeType.Element

          Select Case Reader.Name.ToLower

            Case "items"
              curTitle = ""
              strCount = Reader.GetAttribute("count")
              curcount = Val(strCount)
              Reader.MoveToElement()

              If curcount > 0 Then
                ' Owner must be set before reading. References whose key is not among the owner's
                ' items are dropped.
                ItemCollection = Owner.XMLReadItemReferences("items", Reader)
                For Each itm In ItemCollection
                  curItem = Owner.Items.Item(itm)
                  If curItem IsNot Nothing Then Items.Add(curItem)
                Next
              End If

            Case "armoritems"
              curTitle = ""
              strCount = Reader.GetAttribute("count")
              curcount = Val(strCount)
              Reader.MoveToElement()

              If curcount > 0 Then
                ItemCollection = Owner.XMLReadItemReferences("armoritems", Reader)
                For Each itm In ItemCollection
                  curItem = Owner.Items.Item(itm)
                  If curItem IsNot Nothing Then ArmorItems.Add(curItem)
                Next
              End If

            Case "shielditems"
              curTitle = ""
              strCount = Reader.GetAttribute("count")
              curcount = Val(strCount)
              Reader.MoveToElement()

              If curcount > 0 Then
                curShieldArc = New Collection
                ItemCollection = Owner.XMLReadItemReferences("shielditems", "shieldarc", curShieldArc, Reader)
                For Each itm In ItemCollection
                  curItem = Owner.Items.Item(itm)
                  If curItem IsNot Nothing Then
                    ShieldItems.Add(curItem)
                    ' Each shield's arc comes from its "shieldarc" child, keeping ShieldArcs keyed
                    ' alongside ShieldItems.
                    ShieldArcs.Add(curShieldArc(curItem.CollectionKey), curItem.CollectionKey)
                  End If
                Next
              End If

            ' XMLReadOrderedLayers discards the layers unless UserOrderedLayers is already True.
            ' So "userorderedlayers" must come before "orderedlayers" in the file, as XMLWrite
            ' writes it.
            Case "orderedlayers"
              curTitle = ""
              Call XMLReadOrderedLayers(Reader)

            Case "body"
              curTitle = ""
              Body = New Body
              Body.XMLRead(Reader)

            Case "hitlocationtable"
              curTitle = ""
              HitTable = New HitLocationTable
              HitTable.XMLRead(Reader)

            Case Else
              ' Any element not handled above becomes curTitle, which routes the next text node.
              ' The structural cases reset it so their own text is ignored. curTitle keeps the
              ' element's case, so values are only picked up from lowercase names.
              curTitle = Reader.Name  ' items we're looking for 

          End Select

        Case XmlNodeType.Text
          Dim value As String = Reader.Value
          Select Case curTitle

            Case "name"
              Me.Name = value
            Case "bodyimagefile"
              Me.BodyImage.SetFilenames(value, value)
            Case "weight"
              ' CDbl and CInt raise an exception on non-numeric text.
              Weight = CDbl(value)
            Case "shielddb"
              ShieldDB = CInt(value)
            Case "hexmask"
              HexMask = value

            Case "alwaysautocalcarmor"
              ' Any value but "0" reads as True, matching the "-1" XMLWrite writes for True.
              If value = "0" Then
                Me.AlwaysAutoCalcArmor = False
              Else
                Me.AlwaysAutoCalcArmor = True
              End If

            Case "userorderedlayers"
              If value = "0" Then
                Me.UserOrderedLayers = False
              Else
                Me.UserOrderedLayers = True
              End If

            Case "leftflank" : Me.FacingDB(1) = CInt(value)
            Case "leftfront" : Me.FacingDB(2) = CInt(value)
            Case "centerfront" : Me.FacingDB(3) = CInt(value)
            Case "rightfront" : Me.FacingDB(4) = CInt(value)
            Case "rightflank" : Me.FacingDB(5) = CInt(value)
            Case "rear" : Me.FacingDB(6) = CInt(value)

            Case Else

          End Select

        Case XmlNodeType.EndElement
          Select Case Reader.Name
            Case "loadout"
              ' Reading stops at the closing "loadout" element.
              Exit Do
            Case Else
          End Select

      End Select

    Loop
    Return True
  End Function

  Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
    Dim itm As GCATrait
    Writer.WriteStartElement("loadout")
    Writer.WriteElementString("name", Me.Name)

    If Me.BodyImage.FullyQualifiedFileName <> "" Then
      Writer.WriteElementString("bodyimagefile", Me.BodyImage.FullyQualifiedFileName)
    End If

    Writer.WriteElementString("weight", OutNumberShorter(Me.Weight))
    Writer.WriteElementString("shielddb", CStr(Me.ShieldDB))
    Writer.WriteElementString("hexmask", Me.HexMask)

    If Me.AlwaysAutoCalcArmor = True Then
      ' Visual Basic's True converts to -1, hence "-1".
      Writer.WriteElementString("alwaysautocalcarmor", "-1")
    Else
      Writer.WriteElementString("alwaysautocalcarmor", "0")
    End If

    If Me.UserOrderedLayers = True Then
      Writer.WriteElementString("userorderedlayers", "-1")
    Else
      Writer.WriteElementString("userorderedlayers", "0")
    End If

    Writer.WriteStartElement("facingdb")
    Writer.WriteElementString("leftflank", CStr(Me.FacingDB(1)))
    Writer.WriteElementString("leftfront", CStr(Me.FacingDB(2)))
    Writer.WriteElementString("centerfront", CStr(Me.FacingDB(3)))
    Writer.WriteElementString("rightfront", CStr(Me.FacingDB(4)))
    Writer.WriteElementString("rightflank", CStr(Me.FacingDB(5)))
    Writer.WriteElementString("rear", CStr(Me.FacingDB(6)))
    Writer.WriteEndElement()

    Writer.WriteStartElement("items")
    Writer.WriteAttributeString("count", CStr(Me.Items.Count))
    For i = 1 To Items.Count
      itm = Items.Item(i)
      Writer.WriteStartElement("item")
      Writer.WriteAttributeString("idkey", CStr(itm.IDKey))
      Writer.WriteElementString("name", itm.DisplayName)
      Writer.WriteEndElement() ' item
    Next
    Writer.WriteEndElement() ' items

    Writer.WriteStartElement("armoritems")
    Writer.WriteAttributeString("count", CStr(Me.ArmorItems.Count))
    For i = 1 To ArmorItems.Count
      itm = ArmorItems.Item(i)
      Writer.WriteStartElement("item")
      Writer.WriteAttributeString("idkey", CStr(itm.IDKey))
      Writer.WriteElementString("name", itm.DisplayName)
      Writer.WriteEndElement() ' item
    Next
    Writer.WriteEndElement() ' armoritems

    Writer.WriteStartElement("shielditems")
    Writer.WriteAttributeString("count", CStr(Me.ShieldItems.Count))
    For i = 1 To ShieldItems.Count
      itm = ShieldItems.Item(i)
      Writer.WriteStartElement("item")
      Writer.WriteAttributeString("idkey", CStr(itm.IDKey))
      Writer.WriteElementString("name", itm.DisplayName)
      Writer.WriteElementString("shieldarc", CStr(ShieldArcs.Item(itm.CollectionKey)))
      Writer.WriteEndElement() ' item
    Next
    Writer.WriteEndElement() ' shielditems

    Writer.WriteStartElement("orderedlayers")
    Writer.WriteAttributeString("count", CStr(Me.OrderedLayers.Count))
    For i = 1 To OrderedLayers.Count
      Dim newLayer As LayerItem
      newLayer = OrderedLayers(i)
      newLayer.XMLWrite(Writer)
    Next i
    Writer.WriteEndElement() ' OrderedLayers

    Body.XMLWrite(Writer)

    HitTable.XMLWrite(Writer)

    Writer.WriteEndElement()

  End Sub

  ''' <summary>
  ''' The new body comes from the owner by type. Layers and DR strings stay empty until the next
  ''' rebuild, and without an owner the body stays empty.
  ''' </summary>
  Public Sub ChangeBodyType(ByVal NewBodyType As String)
    Body = New Body
    If MyOwner IsNot Nothing Then
      MyOwner.InitBody(Body, NewBodyType)
    End If
  End Sub

  Public Sub ChangeShieldArc(ByVal Trait As GCATrait, ByVal NewArc As String)
    ' Only existing shield items can be changed, and only the shield facings are recomputed.
    If ShieldArcs.Contains(Trait.CollectionKey) Then
      ' Aliases collapse to the three names RebuildActiveShields matches after lowercasing.
      ' Anything else becomes "None", which takes the shield off every facing.
      Select Case NewArc.ToLower
        Case "back", "rear" : NewArc = "Back"
        Case "left arm", "left", "leftarm" : NewArc = "Left Arm"
        Case "right arm", "right", "rightarm" : NewArc = "Right Arm"
        Case Else : NewArc = "None"
      End Select
      ShieldArcs.Remove(Trait.CollectionKey)
      ShieldArcs.Add(NewArc, Trait.CollectionKey)
      Call RebuildActiveShields()
    End If
  End Sub

  Public Overrides Function ToString() As String
    ToString = "Loadout " & Name & ", total weight " & Format$((Me.Weight), modConstants.WeightFormat)
    If MyOwner.IsMetric Then
      ToString = ToString & " kg"
    Else
      ToString = ToString & " lbs"
    End If

  End Function

  ''' <summary>
  ''' Lists the item behind each layer at the location, bottom to top. On the automatic path the
  ''' first two are the placeholders "_Base DR/DB" and "_Bonus DR/DB". The list is empty when the
  ''' location is unknown.
  ''' </summary>
  Public Function ProtectingLocation(ByVal Location As String) As Collection
    Dim strTraitCollectionKey As GCATrait
    Dim curBodyItem As BodyItem
    Dim curList As Collection = New Collection
    Dim layer As BodyItem.ArmorLayer

    If Body.Contains(Location) Then
      curBodyItem = Body.Item(Location)
      For Each layer In curBodyItem.ArmorLayers
        strTraitCollectionKey = layer.ArmorItem
        curList.Add(strTraitCollectionKey)
      Next layer

    End If

    Return curList
  End Function

End Class
