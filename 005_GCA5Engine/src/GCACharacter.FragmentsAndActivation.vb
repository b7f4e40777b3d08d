Option Explicit On
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO

Partial Public Class GCACharacter
    Implements ITaggedObject

#Region "Properties, Events, Declarations, and New"

#End Region
#Region "ItemCache"
    'Stores a bunch of Bonus Definitions for simple creation of bonuses
    'Stores a bunch of Conditional Definitions for simple creation of bonuses
#End Region

#Region "XMLRead"
#Region "XMLRead Extended"
    ''' <summary>
    ''' Reads tagname/tagvalue pairs until the closing extended element and stores them in NewTags;
    ''' always returns True.
    ''' </summary>
    Private Function XMLReadExtendedBlock(ByVal reader As XmlReader, ByVal NewTags As Dictionary(Of String, String)) As Boolean
        Dim strTagName As String = ""
        Dim curNodeType As Integer = 0

        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    Select Case reader.Name
                        Case "tagname"
                            curNodeType = 1
                        Case "tagvalue"
                            curNodeType = 2
                        Case Else
                            ' Any other element drops the pending name, so a tagvalue only pairs
                            ' with the tagname just before it.
                            strTagName = ""
                            curNodeType = 0
                    End Select
                Case XmlNodeType.Text
                    Select Case curNodeType
                        Case 1
                            strTagName = reader.Value
                            ' A ".str" suffix becomes "$" and ".num" becomes "#", so "weight.num"
                            ' is stored as "weight#".
                            If strTagName.EndsWith(".str") Then
                                strTagName = RemoveFromEnd(strTagName, ".str", True)
                                strTagName &= "$"
                            ElseIf strTagName.EndsWith(".num") Then
                                strTagName = RemoveFromEnd(strTagName, ".num", True)
                                strTagName &= "#"
                            End If
                            ' The tag is recorded with an empty value first, so a tagname with no
                            ' following tagvalue still ends up in NewTags.
                            NewTags(strTagName) = ""
                        Case 2
                            If strTagName <> "" Then
                                NewTags(strTagName) = reader.Value
                            End If
                            strTagName = ""
                            curNodeType = 0
                    End Select
                Case XmlNodeType.EndElement
                    Select Case reader.Name
                        Case "extended"
                            Exit Do
                    End Select
            End Select
        Loop
        Return True
    End Function
#End Region
    ''' <summary>
    ''' Applies each tag in the segment to this object and returns the previous values in
    ''' OldTagListSegment as "name(old),name(old)". For example, if cost was 3 and the segment sets
    ''' it to 5, OldTagListSegment becomes "cost(3)".
    ''' </summary>
    Public Function TagListSegmentReplace(ByVal TagListSegment As String, ByRef OldTagListSegment As String) As Boolean
        Dim i As Integer
        Dim TagItems() As String = New String(0) {}
        Dim TagValues() As String = New String(0) {}

        modHelperFunctions.ReturnTagItems(TagListSegment, TagItems, TagValues)

        Dim tempValues(UBound(TagItems)) As String
        Dim blRetVal As Boolean = True

        ' Both arrays are used from index 1, so slot 0 is skipped.
        For i = 1 To UBound(TagItems)
            ' The old value must be read before it is overwritten on the next line.
            tempValues(i) = Me.TagItem(TagItems(i))
            Me.TagItem(TagItems(i)) = TagValues(i)
        Next

        OldTagListSegment = ""
        For i = 1 To UBound(TagItems)
            If OldTagListSegment = "" Then
                OldTagListSegment = TagItems(i) & "(" & tempValues(i) & ")"
            Else
                OldTagListSegment &= "," & TagItems(i) & "(" & tempValues(i) & ")"
            End If
        Next
        Return blRetVal
    End Function

#Region "Populate from Fragment"
    ''' <summary>
    ''' Reads Modifiers from an XML string fragment into an existing trait. If there are errors, they are ignored. Any modifiers in the Fragment are attached to the existing @Trait. Any Modifiers on meta-traits get ignored, since they should have been caught right away. Had to create a new XmlReader since clipboards generate Unicode text which isn't UTF-8, and .Net (or just us) can't read Unicode text from files or clipboards to an XmlDocument because of encoding restrictions. You can't use an XmlTextReader or general Xmlreader based on a Stringstream because the object will be disposed at the end of the Using statement. Also since the Fragment could also contain comments before and after the nodes to be read, we must read them too. Whoopie! Now we will validate the fragment in side the XmlReader to make sure it conforms to the schema.
    ''' </summary>
    ''' <param name="XMLFragmentString">The Fragment, usually as text provided by the clipboard, containing the data to be read.</param>
    ''' <param name="Trait">The character or trait that will become the Owner of the modifiers in the fragment.</param>
    ''' <remarks></remarks>
    Public Sub XMLInsertModsFragment(ByVal XMLFragmentString As String, ByVal Trait As GCATrait)
        Dim curSchema As New XmlSchema
        Dim eventHandler As ValidationEventHandler = New ValidationEventHandler(AddressOf XMLSchemaReadingHandler)

        Dim schemaReader As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "gca5.xsd")
        Try
            curSchema = XmlSchema.Read(schemaReader, AddressOf XMLSchemaReadingHandler)
        Finally
            schemaReader.Close()
        End Try

        Dim fragSettings As XmlReaderSettings = New XmlReaderSettings()
        fragSettings.ConformanceLevel = ConformanceLevel.Fragment
        fragSettings.ValidationFlags = XmlSchemaValidationFlags.None
        fragSettings.ValidationType = ValidationType.Schema
        fragSettings.Schemas.Add(curSchema)
        AddHandler fragSettings.ValidationEventHandler, AddressOf XMLSchemaReadingHandler

        Dim myStringReader As New StringReader(XMLFragmentString)

        Try
            Using reader As XmlReader = XmlReader.Create(myStringReader, fragSettings)
                Do While reader.Read
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            Select Case reader.Name.ToLower
                                Case "modifiers"
                                    Trait.XMLReadModsBlock(Me, reader, True)
                            End Select
                        Case XmlNodeType.EndElement
                                    'Do nothing
                    End Select
                Loop
            End Using
        Catch ex As Exception
            ' Modifiers read before the failure stay attached, and the bonus rebuild below still
            ' runs for them.
            Notify("An error occurred while pasting modifiers. Not everything may have been pasted as expected.", Priority.Red)
        End Try

        'ok so Modifiers have been added to the trait. Now have to add the bonuses.
        RemoveBonusesFromOwner(Trait, False)
        'Handle Bonuses which this character has mods to but are not owned by the mods
        RemoveBonusesFromOwnerMods(Trait)
        'Now add bonuses and bonus mods and push the trait's children
        AddBonusesFromOwner(Trait)
        ' Existing bonuses are removed before they are added back from the trait and all of its
        ' modifiers, including the pasted ones.
        AddBonusesFromOwnerMods(Trait)

        'recalculate
        Trait.Calculate()
        RefreshList(Trait.ItemType) = True
        TrickleRecalcItems()
    End Sub

    Private Function XMLReadTraitsFragment(ByVal ClosingBlock As String, ByVal Reader As XmlReader, Optional ByVal DoNotCalc As Boolean = False) As Boolean
        Dim Count As Integer
        Dim Success As Boolean
        Dim CurTrait As GCATrait
        Dim TraitNotClonable As Boolean
        Dim PosCount As String = ""
        Count = 0
        TraitNotClonable = False
        Success = True

        ' A missing or non-numeric count gives 0, and then nothing is read at all.
        PosCount = Reader.GetAttribute("count")
        Count = Val(PosCount)
        If Count = 0 Then Return True

        Reader.MoveToElement()

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "trait"
                            CurTrait = New GCATrait()
                            CurTrait.Owner = Me
                            CurTrait.IsAdding = True
                            CurTrait.XMLRead(Reader, Success)
                            TraitNotClonable = False
                            ' A trait carrying owned, keep or pkids is a component or an owner and
                            ' is rejected below; only traits without all three are pasted.
                            If CurTrait.TagItem("owned") = "" AndAlso CurTrait.TagItem("keep") = "" AndAlso CurTrait.TagItem("pkids") = "" Then
                                TraitNotClonable = True
                            End If
                            If TraitNotClonable Then
                                If CurTrait.ItemType = TraitTypes.Stats Then 'if we have stats, check for duplicates
                                    If CurTrait.NameExt = "" Then
                                        ' Count is reused here to hold the position of an existing
                                        ' Stats trait with the same name, and any match blocks the
                                        ' paste.
                                        Count = ItemPositionByNameOnly(CurTrait.Name, 1, 0)
                                    Else
                                        Count = ItemPositionByNameAndExt(CurTrait.FullName, 1, 0)
                                    End If
                                    If Count > 0 Then
                                        Notify("Duplicate Attributes are not allowed; not pasting trait: " & CurTrait.FullNameTLPrefixed, Priority.Red)
                                        CachedBonuses.Clear()
                                        CachedConditionals.Clear()
                                        Continue Do
                                    End If
                                End If
                                'add the trait to the additionstack
                                charAddedItemsStack.Add(CurTrait)
                                ' The pasted trait gets a fresh key so it cannot collide with the
                                ' key it was copied with.
                                CurTrait.IDKey = NewKey()
                                If CurTrait.TagItem("locked") <> "" Then
                                    CurTrait.DeleteTag("locked")
                                End If
                                Items.Add(CurTrait)
                                ItemsByType(CInt(CurTrait.ItemType)).Add(CurTrait)
                                'reset any links the parent may have
                                CreateAffectsLinks(CurTrait)

                                ' CachedBonuses and CachedConditionals are filled while this trait
                                ' is read. They are linked and queued here, then cleared, so the
                                ' next trait in the fragment starts empty.
                                For Each cur As Bonus In CachedBonuses
                                    CreateBonusAffectsLinks(cur)
                                    PushRecalcBonus(cur)
                                Next
                                For Each cur As Bonus In CachedConditionals
                                    CreateConditionalAffectsLinks(cur)
                                    PushRecalcBonus(cur)
                                Next

                                CachedBonuses.Clear()
                                CachedConditionals.Clear()

                                BuildTraitSymbols(CurTrait)
                                ' With DoNotCalc the trait is only queued for recalculation, not
                                ' calculated now.
                                If Not DoNotCalc Then CurTrait.Calculate()
                                PushRecalcItems(CurTrait)
                            Else
                                Notify("Can't paste components or their owners.", Priority.Red)
                                ' Clearing the caches here too keeps a rejected trait's bonuses
                                ' from being linked to the next pasted trait.
                                CachedBonuses.Clear()
                                CachedConditionals.Clear()
                            End If
                    End Select
                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case ClosingBlock
                            Exit Do
                    End Select
            End Select
        Loop
        Return True
    End Function

#End Region
#Region "When to Remove?"
    ''' <summary>
    ''' Unhides a Trait and re-enables any Modifiers that are active for the Trait
    ''' </summary>
    ''' <param name="CollectionKey"></param>
    ''' <remarks></remarks>
    Public Sub ReActivateItem(ByVal CollectionKey As String)
        If Not Items.Contains(CollectionKey) Then Exit Sub
        Dim CurItem As GCATrait
        Dim cur As GCATrait
        Dim Count As Integer
        CurItem = Items(CollectionKey)
        ' Only an item marked inactive is restored, so calling this on an active item does
        ' nothing, not even for its children.
        If CurItem.TagItem("inactive") <> "" Then
            CurItem.DeleteTag("inactive")
            CurItem.Dirty = True

            'add bonuses back in for the trait and its mods which are active
            AddBonusesFromOwner(CurItem)
            ' Restores bonuses only on modifiers still marked inactive.
            ReActivateItemModsBonuses(CurItem)

            'clear tokens associated with this trait
            CachedTokens.ClearTokensForItem(CurItem)

            RefreshList(CurItem.ItemType) = True

            'We are adding new links to the parent and its mods, so create links for all the new items as well.
            CreateAffectsLinks(CurItem)
            'recalculate
            PushRecalcItems(CurItem)

            ' Children and the items listed in pkids are reactivated recursively. Each nested call
            ' also runs TrickleRecalcItems.
            If CurItem.Children.Count > 0 Then
                For Each cur In CurItem.Children
                    ReActivateItem(cur.CollectionKey)
                Next
            End If

            If CurItem.TagItem("pkids") <> "" Then
                Dim strKids() As String = ParseArray(CurItem.TagItem("pkids"), ",", ParserMatch.None)
                For Count = 1 To UBound(strKids)
                    If strKids(Count) <> "" Then
                        ' pkids holds bare ids, and the collection key is "k" followed by the id.
                        Dim tempKey As String = "k" & strKids(Count)
                        cur = Items.Item(tempKey)
                        If Not cur Is Nothing Then
                            ReActivateItem(cur.CollectionKey)
                        End If
                    End If
                Next
            End If

            TrickleRecalcItems()
        End If
    End Sub
    Public Sub ReActivateItemModsBonuses(ByVal Owner As IModifiableObject)
        Dim Count As Integer
        For Count = 1 To Owner.Mods.Count
            ' Recursion stops at a modifier that is already active, so its own modifiers are not
            ' revisited.
            If Owner.Mods.Item(Count).TagItem("inactive") <> "" Then
                Owner.Mods.Item(Count).DeleteTag("inactive")
                AddBonusesFromOwner(Owner.Mods.Item(Count))
                ReActivateItemModsBonuses(Owner.Mods.Item(Count))
            End If
        Next
    End Sub
#Region "Activation and Deactivation"
    ''' <summary>
    ''' Hides a trait, normally because of a Delete but also for effects like Invisibility
    ''' </summary>
    ''' <param name="CollectionKey"></param>
    ''' <param name="Reason">The string to be placed in the Inactive tag of the Trait, defaults to "yes"</param>
    ''' <remarks></remarks>
    Public Sub DeActivateItem(ByVal CollectionKey As String, Optional ByVal Reason As String = "yes")
        If Not Items.Contains(CollectionKey) Then Exit Sub
        Dim CurItem As GCATrait
        Dim cur As GCATrait
        Dim Count As Integer
        CurItem = Items(CollectionKey)

        ' Any existing inactive reason is overwritten, even if the item was already inactive.
        CurItem.TagItem("inactive") = Reason
        CurItem.Dirty = True
        RefreshList(CurItem.ItemType) = True

        'remove the bonuses
        RemoveBonusesFromOwner(CurItem, True)
        ' Modifiers always get "yes", while children and pkids items receive the caller's Reason.
        DeActivateItemModsBonuses(CurItem, "yes")

        'clear tokens associated with this trait
        CachedTokens.ClearTokensForItem(CurItem)
        PushRecalcItems(CurItem)

        If CurItem.Children.Count > 0 Then
            For Each cur In CurItem.Children
                DeActivateItem(cur.CollectionKey, Reason)
            Next
        End If

        If CurItem.TagItem("pkids") <> "" Then
            Dim strKids() As String = ParseArray(CurItem.TagItem("pkids"), ",", ParserMatch.None)
            For Count = 1 To UBound(strKids)
                If strKids(Count) <> "" Then
                    Dim tempKey As String = "k" & strKids(Count)
                    cur = Items.Item(tempKey) 'deactivate his children if any
                    If Not cur Is Nothing Then
                        DeActivateItem(cur.CollectionKey, Reason)
                    End If
                End If
            Next
        End If

        TrickleRecalcItems()
    End Sub

    ''' <summary>
    ''' Marks every modifier at every depth inactive and strips its bonuses.
    ''' </summary>
    Public Sub DeActivateItemModsBonuses(ByVal Owner As IModifiableObject, Optional ByVal Reason As String = "yes")
        Dim Count As Integer
        For Count = 1 To Owner.Mods.Count
            Owner.Mods.Item(Count).TagItem("inactive") = Reason
            RemoveBonusesFromOwner(Owner.Mods.Item(Count), True)
            DeActivateItemModsBonuses(Owner.Mods.Item(Count), "yes")
        Next
    End Sub
#End Region
#Region "Disable"
    ''' <summary>
    ''' Only items that carry a keep tag and are not already disabled are handled. Both checks make
    ''' a second call a no-op.
    ''' </summary>
    Public Sub DisableItem(ByVal curItem As GCATrait)
        If curItem.TagItem("disabled") <> "" Then Exit Sub
        If curItem.TagItem("keep") = "" Then Exit Sub
        Me.ItemAddSpent(curItem.ItemType) = True

        DisableItemBonuses(curItem)
        DisableItemTaboos(curItem)

        ' Name, needs and taboo are saved under "*disabled*" tags so EnableItem can restore them.
        curItem.TagItem("name*disabled*") = curItem.Name
        curItem.TagItem("disabled") = "yes"
        If curItem.TagItem("needs") <> "" Then
            curItem.TagItem("needs*disabled*") = curItem.TagItem("needs")
            curItem.DeleteTag("needs")
        End If
        If curItem.TagItem("taboo") <> "" Then
            curItem.TagItem("taboo*disabled*") = curItem.TagItem("taboo")
            curItem.DeleteTag("taboo")
        End If
        Dim originalname As String = curItem.Name
        Dim originalnameext As String = curItem.NameExt
        Dim originalkey As String = curItem.TagItem("keep")
        RenameItem(curItem, curItem.Name & "*DISABLED*", curItem.NameExt, True, True)
        Dim cp As GCATrait = curItem
        Dim XMLString As String = "NO " & originalname
        Dim nType As Integer
        If originalnameext <> "" Then XMLString &= " (" & originalnameext & ")"
        ' cp is the same object as curItem. The counterpart mirrors its points: "Luck" at 15
        ' points becomes "NO Luck, -15", a disadvantage. A trait at 0 or fewer points becomes an
        ' advantage with the absolute value.
        If cp.Points > 0 Then
            XMLString &= ", -" & cp.Points
            nType = TraitTypes.Disadvantages
        Else
            XMLString &= ", " & Math.Abs(cp.Points)
            nType = TraitTypes.Advantages
        End If
        XMLString &= ", locked(yes), disabled(yes)"
        ' disabledfrom lets EnableItem find the original when it is called on the counterpart.
        XMLString &= ", disabledfrom(" & curItem.IDKey & ")"
        If originalkey <> "" Then XMLString &= ", keep(" & originalkey & ")"
        Dim xmlTagString = MyLibrary.ReturnAdTagList(XMLString)

        Dim keyID As Long
        keyID = CreateNewItem(nType, xmlTagString, "", "", True, True, True)
        ' The counterpart's id is added to the keeper's pkids so it is handled as one of that
        ' owner's child items.
        If originalkey <> "" Then
            Dim origkey As String = "k" & originalkey
            Dim KeepTagString As String = Items(origkey).TagItem("pkids")
            InsertItemIntoList("" & keyID, KeepTagString)
            Items(origkey).TagItem("pkids") = KeepTagString
        End If
        ' disabledwith holds the counterpart's key, which EnableItem uses to remove it.
        curItem.TagItem("disabledwith") = keyID.ToString
        TrickleRecalcItems()
        RaiseEvent ItemsChanged(Me)
    End Sub

    Public Sub DisableItemBonuses(ByVal Owner As IModifiableObject)
        RemoveBonusesFromOwner(Owner, True)
        For x = 1 To Owner.Mods.Count
            DisableItemBonuses(Owner.Mods.Item(x))
        Next
    End Sub
    Public Sub DisableItemTaboos(ByVal Owner As IModifiableObject)
        RemoveTaboosFromOwner(Owner)
        For x = 1 To Owner.Mods.Count
            DisableItemTaboos(Owner.Mods.Item(x))
        Next
    End Sub
    Public Sub EnableItemBonuses(ByVal Owner As IModifiableObject)
        AddBonusesFromOwner(Owner)
        For x = 1 To Owner.Mods.Count
            EnableItemBonuses(Owner.Mods.Item(x))
        Next
    End Sub
    Public Sub EnableItemTaboos(ByVal Owner As IModifiableObject)
        AddTaboosFromOwner(Owner)
        For x = 1 To Owner.Mods.Count
            EnableItemTaboos(Owner.Mods.Item(x))
        Next
    End Sub
    Public Sub EnableItem(ByVal curItem As GCATrait)
        If curItem.TagItem("disabled") = "" Then Exit Sub
        Dim disabledkey As Long
        Dim disabledkeystring As String
        Dim disabledtokey As String
        ' Only the original has disabledwith, so a call on the counterpart switches to the
        ' original through disabledfrom.
        If curItem.TagItem("disabledwith") = "" Then
            disabledkeystring = curItem.TagItem("disabledfrom")
            disabledtokey = "k" & disabledkeystring
            curItem = Items(disabledtokey)
        End If
        Me.ItemAddSpent(curItem.ItemType) = True

        DisableItemBonuses(curItem)
        DisableItemTaboos(curItem)

        If curItem.TagItem("needs*disabled*") <> "" Then
            curItem.TagItem("needs") = curItem.TagItem("needs*disabled*")
            curItem.DeleteTag("needs*disabled*")
        End If
        If curItem.TagItem("taboo*disabled*") <> "" Then
            curItem.TagItem("taboo") = curItem.TagItem("taboo*disabled*")
            curItem.DeleteTag("taboo*disabled*")
        End If
        Dim originalname As String = curItem.TagItem("name*disabled*")
        ' The name extension was never changed by disabling, so the current one is the original.
        Dim originalnameext As String = curItem.NameExt
        curItem.DeleteTag("name*disabled*")
        curItem.DeleteTag("disabled")
        RenameItem(curItem, originalname, originalnameext, True, True)
        EnableItemTaboos(curItem)
        ' The counterpart is removed by key, and it is also dropped from DeletedItems so it is not
        ' kept as a deleted item.
        disabledkey = CLng(curItem.TagItem("disabledwith"))
        RemoveItem("k" & disabledkey)
        If DeletedItems.Contains("k" & disabledkey) Then DeletedItems.Remove("k" & disabledkey)
        PushTrickle(curItem)
        RaiseEvent ItemsChanged(Me)
    End Sub
#End Region
    ''' <summary>
    ''' addmode holds "|"-separated mode definitions with quotes and braces stripped. Each one
    ''' becomes a new mode on the root owner of the modifier.
    ''' </summary>
    Public Sub ModAddsNewMode(ByVal newMod As GCAModifier)
        Dim curMode As Integer
        Dim Parent As GCATrait
        Parent = RootOwnerItem(newMod)
        Dim ModeString As String = newMod.TagItem("addmode")
        ' No addmode tag means there is no work to do.
        If ModeString = "" Then
            Exit Sub
        Else
            Dim ModeArray() As String
            ModeArray = New String(0) {}
            ModeArray = ParseArray(ModeString, "|", ParserMatch.BracesParensQuotes)
            For Count As Integer = 1 To UBound(ModeArray)
                RemoveQuotes(ModeArray(Count))
                RemoveBraces(ModeArray(Count))

                curMode = Parent.AddNewMode(ModeArray(Count))
            Next Count
        End If
    End Sub

    Private Sub ProcessPendingChildKeyList()
        'Sub CorrectPreReqs from the old gurps engine has been replaced for the most part by reading the requirements list as a chunk of text into a script tag. However, sometimes children may be added after the requirements were read. In the new chargen, when adding new children, care is being taken not to reset requirements for a parent when adding new children if the parent already has requirements.
        'But loading from file will produce a character without Requirements strings on parents with children, who added new children by random chargen. In these cases, a "PendingChildKeyList" tag is added to the parent and the ChildKeyList is not read right away by setting the requirements. Instead we read the keylist after all the keys are read from the file and then after the character has been chewed over, if it still has a Pending Child Key list, we will add the kids to req's now that they have been read in.
        Dim Count As Integer
        For Count = 1 To Items.Count
            Dim cpit As GCATrait
            cpit = Items(Count)
            If cpit.TagItem("PendingChildKeyList") <> "" Then
                cpit.ChildKeyList = cpit.TagItem("PendingChildKeyList")
            End If
            ' The tag is deleted from every item whether or not it was used, so it never survives
            ' this pass.
            cpit.DeleteTag("PendingChildKeyList")
        Next
    End Sub

#End Region
#End Region
End Class
