' Reads and writes parts of a character's XML data. Each private XMLRead routine takes a reader
' sitting on a block's start element and reads forward. It routes text to character fields or
' Settings according to the most recent start tag, and stops at the block's own end tag, leaving
' the reader there for its caller. The XMLWrite functions build indented XML fragments in a
' StringBuilder, for modifiers and for traits grouped by list. The XMLInsert routines parse pasted
' fragments and merge tags, traits or a new mode into the character, then redo bonuses and
' recalculation so dependent values catch up.
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Xml

Partial Public Class GCACharacter
    Implements ITaggedObject

    ''' <summary>
    ''' Reads a skill-type block, whose start element carries a count attribute. It builds one
    ''' SkillCosts per skilltype child, lets it read itself and compute its values, then appends it
    ''' to SkillTypes. It always returns True.
    ''' </summary>
    Private Function XMLReadSkillTypesBlock(ByVal Reader As XmlReader) As Boolean
        Dim HoldingString As String = ""
        Dim TraitListGroupingCount As Integer = 0
        Dim TempTraitListGroupingOptions As SkillCosts

        HoldingString = Reader.GetAttribute("count")
        ' Val reads only the leading number, so a non-numeric count such as "abc" gives 0.
        TraitListGroupingCount = Val(HoldingString)
        ' With a count of 0 the reader is left on the start element and nothing is added. Any
        ' children are then seen by whatever loop called this routine.
        If TraitListGroupingCount = 0 Then
            Return True
        End If

        ' Puts the reader back on the element node rather than an attribute, so the next Read
        ' steps into the children.
        Reader.MoveToElement()

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "skilltype"
                            TempTraitListGroupingOptions = New SkillCosts
                            ' SkillCosts.XMLRead consumes its own element, so this loop only sees
                            ' what follows each skilltype.
                            TempTraitListGroupingOptions.XMLRead(Reader)
                            TempTraitListGroupingOptions.CalcValues()
                            SkillTypes.Add(TempTraitListGroupingOptions)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        ' Element names are compared case-sensitively, so only a lowercase closing
                        ' tag ends the loop. Without it, reading would run on to the end of the
                        ' document.
                        Case "skilltypes"
                            Exit While
                    End Select
            End Select
        End While

        Return True
    End Function

    Private Function XMLReadAuthor(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    ' Text nodes carry no element name, so the latest start tag is remembered and
                    ' used to decide where the following text belongs.
                    CurrentElementName = Reader.Name

                Case XmlNodeType.Text
                    ElementValue = Reader.Value
                    Select Case CurrentElementName
                        Case "name"
                        Case "version"
                        Case "copyright"
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "author"
                            Exit While
                    End Select

            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Reads the parry and block choices: the key and the text of what is used are kept as strings,
    ''' and the scores are converted with Val, so "12.5" gives 12.5 and a non-numeric score gives 0.
    ''' </summary>
    Private Function XMLReadBasicDefense(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    CurrentElementName = Reader.Name

                ' An empty element yields no text node, so its field keeps its prior value.
                Case XmlNodeType.Text
                    ElementValue = Reader.Value

                    Select Case CurrentElementName
                        Case "parryidkey"
                            ParryIDKey = ElementValue
                        Case "parryusing"
                            ParryUsing = ElementValue
                        Case "parryscore"
                            ParryScore = Val(ElementValue)
                        Case "blockidkey"
                            BlockIDKey = ElementValue
                        Case "blockusing"
                            BlockUsing = ElementValue
                        Case "blockscore"
                            BlockScore = Val(ElementValue)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "basicdefense"
                            Exit While
                    End Select
            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Reads the names of the sheets used for on-screen view, printing and export. The single sheet
    ''' names overwrite their fields, while each alternate sheet is passed to an add routine, so
    ''' several alternate elements build up a list.
    ''' </summary>
    Private Function XMLReadOutput(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    CurrentElementName = Reader.Name

                Case XmlNodeType.Text
                    ElementValue = Reader.Value

                    Select Case CurrentElementName
                        Case "sheetviewsheet"
                            pQuickView = ElementValue

                        Case "charactersheet"
                            pPrintSheet = ElementValue

                        Case "altcharactersheet"
                            AltPrintSheetsAdd(ElementValue)
                            ' Clearing the remembered name means a further text node read before
                            ' the next start tag, such as text split around a comment, is not
                            ' added as a second alternate. The single-valued cases simply
                            ' overwrite, so they need no reset.
                            CurrentElementName = ""

                        Case "exportsheet"
                            pExportSheet = ElementValue

                        Case "altexportsheet"
                            AltExportSheetsAdd(ElementValue)
                            CurrentElementName = ""

                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "output"
                            Exit While
                    End Select
            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Reads descriptive vitals as plain strings. The portrait can arrive two ways: a portraitfile
    ''' text naming a file, or a portraitimage CDATA section holding Base64 image data.
    ''' </summary>
    Private Function XMLReadVitals(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String = ""
        Dim PortraitImage As Bitmap

        While Reader.Read()
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CurrentElementName = Reader.Name

                Case XmlNodeType.Text
                    ElementValue = Reader.Value

                    Select Case CurrentElementName
                        Case "race"
                            Race = ElementValue
                        Case "height"
                            Height = ElementValue
                        Case "weight"
                            Weight = ElementValue
                        Case "age"
                            Age = ElementValue
                        Case "appearance"
                            Appearance = ElementValue
                        Case "portraitfile"
                            Portrait = ElementValue
                        Case Else
                    End Select

                ' The embedded image must sit in a CDATA section. A plain text node under
                ' portraitimage matches no case in the text branch and is ignored.
                Case XmlNodeType.CDATA
                    Select Case CurrentElementName
                        Case "portraitimage"
                            ElementValue = Reader.Value
                            ' Decodes the Base64 text into a Bitmap and makes it the character's
                            ' portrait image.
                            PortraitImage = Base64StringToBitmap(ElementValue)
                            MyPortraitImage = PortraitImage
                            Dim TempBM As Bitmap = MyPortraitImage
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "vitals"
                            Exit While
                    End Select

            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Reads the trait grouping options, one per list type, indexed into TraitGrouping by the list
    ''' each set applies to. Like the skill-type reader, a count of 0 returns at once and leaves the
    ''' reader on the start element.
    ''' </summary>
    Private Function XMLReadTraitGroupingBlock(ByVal Reader As XmlReader) As Boolean
        Dim HoldingString As String = ""
        Dim TraitListGroupingCount As Integer = 0
        Dim TempTraitListGroupingOptions As TraitListGroupingOptions

        HoldingString = Reader.GetAttribute("count")
        TraitListGroupingCount = Val(HoldingString)
        If TraitListGroupingCount = 0 Then
            Return True
        End If

        Reader.MoveToElement()

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "groupingoptions"
                            TempTraitListGroupingOptions = New TraitListGroupingOptions
                            ' TraitListGroupingOptions reads its own element, including the
                            ' AppliesTo value used below.
                            TempTraitListGroupingOptions.XMLRead(Reader)
                            ' Only values from 1 up to ListTypes.Templates are stored; zero,
                            ' negative or larger values are dropped. A later entry for the same
                            ' list replaces an earlier one.
                            If TempTraitListGroupingOptions.AppliesTo <= ListTypes.Templates AndAlso TempTraitListGroupingOptions.AppliesTo > 0 Then
                                TraitGrouping(TempTraitListGroupingOptions.AppliesTo) = TempTraitListGroupingOptions
                            End If
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "traitgrouping"
                            Exit While
                    End Select

            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Reads the settings block. Flags go either to the shared Settings object or to properties of
    ''' this character, and a nested traitgrouping block is handed to its own reader.
    ''' </summary>
    Private Function XMLReadSettings(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    CurrentElementName = Reader.Name
                    Select Case Reader.Name
                        Case "traitgrouping"
                            ' The nested reader consumes through the closing traitgrouping tag, so
                            ' this loop resumes after it. When that block's count is 0, its
                            ' children are instead read here and fall through to no match.
                            XMLReadTraitGroupingBlock(Reader)
                        Case Else
                    End Select

                Case XmlNodeType.Text
                    ElementValue = Reader.Value

                    Select Case CurrentElementName
                        Case "ruleof"
                            ' Val turns the text into a number; non-numeric text gives 0.
                            Settings.RuleOf = Val(ElementValue)
                        Case "globalruleof"
                            ' Every flag below uses one rule: the exact text "0" means False, and
                            ' any other text, such as "1", "-1" or "yes", means True.
                            If ElementValue = "0" Then
                                Settings.GlobalRuleOf = False
                            Else
                                Settings.GlobalRuleOf = True
                            End If
                        Case "modmultpercents"
                            If ElementValue = "0" Then
                                Settings.ModMultPercents = False
                            Else
                                Settings.ModMultPercents = True
                            End If
                        Case "usediceaddsconversion"
                            If ElementValue = "0" Then
                                Settings.UseDiceAddsConversion = False
                            Else
                                Settings.UseDiceAddsConversion = True
                            End If
                        Case "allownoniqoptspecs"
                            If ElementValue = "0" Then
                                Settings.AllowNonIQOptSpecs = False
                            Else
                                Settings.AllowNonIQOptSpecs = True
                            End If

                        Case "allowstackingdeflect"
                            If ElementValue = "0" Then
                                Settings.AllowStackingDeflect = False
                            Else
                                Settings.AllowStackingDeflect = True
                            End If

                        Case "allowstackingfortify"
                            If ElementValue = "0" Then
                                Settings.AllowStackingFortify = False
                            Else
                                Settings.AllowStackingFortify = True
                            End If

                        Case "inplay"
                            If ElementValue = "0" Then
                                InPlay = False
                            Else
                                InPlay = True
                            End If

                        Case "showcharactertraitsymbols"
                            If ElementValue = "0" Then
                                ShowCharacterTraitSymbols = False
                            Else
                                ShowCharacterTraitSymbols = True
                            End If

                        Case "rendernonloadoutitemsinactive"
                            If ElementValue = "0" Then
                                RenderNonLoadoutItemsInactive = False
                            Else
                                RenderNonLoadoutItemsInactive = True
                            End If

                        Case "grayoutinactiveitems"
                            If ElementValue = "0" Then
                                GrayOutInactiveItems = False
                            Else
                                GrayOutInactiveItems = True
                            End If

                        Case "includeunassigneditemsincurrentloadout"
                            If ElementValue = "0" Then
                                IncludeUnassignedItemsInCurrentLoadout = False
                            Else
                                IncludeUnassignedItemsInCurrentLoadout = True
                            End If
                        Case "nodefaultleveldiscount"
                            If ElementValue = "0" Then
                                Settings.NoDefaultLevelDiscount = False
                            Else
                                Settings.NoDefaultLevelDiscount = True
                            End If
                        Case "allowusertraitordering"
                            If ElementValue = "0" Then
                                AllowUserTraitOrdering = False
                            Else
                                AllowUserTraitOrdering = True
                            End If

                        Case "flagoverspentskills"
                            If ElementValue = "0" Then
                                Settings.FlagOverspentSkills = False
                            Else
                                Settings.FlagOverspentSkills = True
                            End If


                        ' VB allows a runtime expression in Case, so this matches the lowercase
                        ' tag "applydbtoactivedefenses". Tag names are compared case-sensitively,
                        ' so a mixed-case tag in the file would not match.
                        Case "ApplyDBToActiveDefenses".ToLower
                            If ElementValue = "0" Then
                                Settings.ApplyDBToActiveDefenses = False
                            Else
                                Settings.ApplyDBToActiveDefenses = True
                            End If
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "settings"
                            Exit While
                    End Select
            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Reads the system block. Only the lastkey text is kept, in pLastKey; a version text is
    ''' matched but not stored.
    ''' </summary>
    Private Function XMLReadSystem(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String

        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    CurrentElementName = Reader.Name

                Case XmlNodeType.Text
                    ElementValue = Reader.Value

                    Select Case CurrentElementName
                        Case "version"
                        Case "lastkey"
                            pLastKey = ElementValue
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "system"
                            Exit While
                    End Select

            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Reads a library block, adding each book text to the caller's Books collection. LibName is
    ''' passed ByVal, so the name assigned below is seen only inside this routine.
    ''' </summary>
    Private Function XMLReadLibrary(ByVal Reader As XmlReader, ByVal LibName As String, ByVal Books As Collection) As Boolean
        Dim CurrentElementName As String = ""
        Dim ElementValue As String
        While Reader.Read()
            Select Case Reader.NodeType

                Case XmlNodeType.Element
                    CurrentElementName = Reader.Name

                Case XmlNodeType.Text
                    ElementValue = Reader.Value

                    Select Case CurrentElementName
                        Case "name"
                            LibName = ElementValue
                        Case "book"
                            ' Duplicate book texts are each added again, one entry per book
                            ' element.
                            Books.Add(ElementValue)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "library"
                            Exit While
                    End Select

            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Writes the modifiers of the given traits as an XML fragment with one modifiers element for
    ''' each trait that has any modifiers. The elements are not wrapped, so the result may have
    ''' several top-level elements.
    ''' </summary>
    Public Function XMLWriteMods(ByVal Traits As Collection) As String
        Dim I As Integer
        Dim CurrentMod As GCATrait

        ' An empty collection gives an empty string. A collection whose traits all lack modifiers
        ' also gives an empty string, because nothing is written.
        If Traits.Count <= 0 Then
            Return ""
        End If
        Dim XMLString As New StringBuilder(512)
        Dim tmpSettings As New XmlWriterSettings()
        tmpSettings.Indent = True
        ' Fragment conformance lets the writer emit several top-level modifiers elements without a
        ' single root.
        tmpSettings.ConformanceLevel = ConformanceLevel.Fragment
        Using XMLOut As XmlWriter = XmlWriter.Create(XMLString, tmpSettings)
            For Each CurrentMod In Traits
                If CurrentMod.Mods.Count > 0 Then
                    XMLOut.WriteStartElement("modifiers")
                    ' Mods is indexed from 1. For a trait with 3 modifiers, items 1, 2 and 3 each
                    ' write themselves inside the same modifiers element.
                    For I = 1 To CurrentMod.Mods.Count()
                        CurrentMod.Mods(I).XMLWrite(XMLOut)
                    Next

                    XMLOut.WriteEndElement()

                End If
            Next
        End Using

        Return XMLString.ToString()
    End Function

    ''' <summary>
    ''' Serialises traits grouped by list type. It sorts the traits into twelve buckets by ItemType,
    ''' then writes one child of a traits root for each non-empty bucket. Each child is named after
    ''' its list in lowercase and carries a count attribute.
    ''' </summary>
    Public Function XMLWriteTraits(ByVal Traits As SortedTraitCollection) As String
        If Traits.Count() <= 0 Then
            Return ""
        End If
        Dim CurrentTrait As GCATrait

        Dim I As Integer

        Dim TraitColMap As New TraitsByTypeCollection

        ' Makes twelve empty buckets keyed "k1" to "k12", so every ItemType the traits use must
        ' fall in 1 to 12 for the lookup below to find a bucket.
        For I = 1 To 12
            Dim TempCol As New SortedTraitCollection
            TraitColMap.Add(TempCol, "k" & I)
        Next

        Dim MyCol As SortedTraitCollection

        For Each CurrentTrait In Traits
            ' The bucket is chosen by the trait's ItemType, so traits keep their input order
            ' within each list.
            MyCol = TraitColMap(CurrentTrait.ItemType)
            MyCol.Add(CurrentTrait)
        Next

        Dim XMLString As New StringBuilder(512)
        Dim tmpSettings As New XmlWriterSettings()
        tmpSettings.Indent = True
        tmpSettings.ConformanceLevel = ConformanceLevel.Fragment

        Using XMLOut As XmlWriter = XmlWriter.Create(XMLString, tmpSettings)
            XMLOut.WriteStartElement("traits")

            ' Buckets are written in index order and empty ones are skipped. With 3 traits in
            ' bucket 5 and 1 in bucket 2, the output holds bucket 2's element with count="1", then
            ' bucket 5's with count="3".
            For I = 1 To 12
                MyCol = TraitColMap.Item(I)

                If MyCol.Count() > 0 Then
                    XMLOut.WriteStartElement(ReturnListNameNew(I).ToLower())
                    XMLOut.WriteAttributeString("count", MyCol.Count().ToString())

                    For Each CurrentTrait In MyCol
                        CurrentTrait.XMLWrite(XMLOut)
                    Next

                    XMLOut.WriteEndElement() 'List
                End If
            Next

            XMLOut.WriteEndElement()
        End Using

        Return XMLString.ToString()
    End Function

    ''' <summary>
    ''' Applies a pasted tags fragment to one trait, then rebuilds that trait's bonuses and
    ''' recalculates. Any tags element in the fragment, in any letter case, is passed to the trait
    ''' to read.
    ''' </summary>
    Public Sub XMLInsertTagsFragment(ByVal XMLFragmentString As String, ByVal Trait As GCATrait)
        Dim myschema As New System.Xml.Schema.XmlSchema
        Dim SchemaReader As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "gca5.xsd")
        SchemaReader.Close()
        Dim SchemaValidations As System.Xml.Schema.ValidationEventHandler = New System.Xml.Schema.ValidationEventHandler(AddressOf XMLSchemaReadingHandler)
        Dim XMLValidatorSettings As XmlReaderSettings = New XmlReaderSettings
        ' Fragment conformance accepts pasted text with several top-level elements or no single
        ' root.
        XMLValidatorSettings.ConformanceLevel = ConformanceLevel.Fragment
        XMLValidatorSettings.ValidationFlags = Schema.XmlSchemaValidationFlags.None
        XMLValidatorSettings.ValidationType = ValidationType.Schema
        Dim tr As StringReader = New StringReader(XMLFragmentString)
        Dim ElementName As String
        Try
            Using XMLValidator As XmlReader = XmlReader.Create(tr, XMLValidatorSettings)
                While XMLValidator.Read()
                    Select Case XMLValidator.NodeType


                        Case XmlNodeType.Element
                            ElementName = XMLValidator.Name.ToLower
                            Select Case ElementName
                                Case "tags"
                                    Trait.XMLReadTagsFragment(XMLValidator)
                            End Select
                        Case XmlNodeType.EndElement

                    End Select
                End While
            End Using
        Catch ex As Exception
            Notify("An error occurred while pasting tags. Not everything may have been pasted as expected.", Priority.Red)
        End Try

        ' The trait's own bonuses and its modifiers' bonuses are removed and then added back, so
        ' the bonuses on record follow the trait's current tags.
        RemoveBonusesFromOwner(Trait, False)
        RemoveBonusesFromOwnerMods(Trait)
        AddBonusesFromOwner(Trait)
        AddBonusesFromOwnerMods(Trait)

        Trait.Calculate()
        ' Marks the trait's list for refresh, then lets recalculation spread to dependent items.
        RefreshList(Trait.ItemType) = True
        TrickleRecalcItems()

    End Sub

    ''' <summary>
    ''' Merges a pasted fragment of trait lists into the character. Each known list element flags
    ''' its list on the character and is handed to XMLReadTraitsFragment. Afterwards the added
    ''' traits, collected in charAddedItemsStack, are relinked to their pasted parents, and the
    ''' affected containers are recalculated.
    ''' </summary>
    Public Sub XMLInsertTraitsFragment(ByVal XMLFragmentString As String)
        Dim CurrentTrait As GCATrait
        Dim myschema As New System.Xml.Schema.XmlSchema
        Dim SchemaReader As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "gca5.xsd")
        SchemaReader.Close()
        Dim SchemaValidations As System.Xml.Schema.ValidationEventHandler = New System.Xml.Schema.ValidationEventHandler(AddressOf XMLSchemaReadingHandler)
        Dim XMLValidatorSettings As XmlReaderSettings = New XmlReaderSettings
        XMLValidatorSettings.ConformanceLevel = ConformanceLevel.Fragment
        XMLValidatorSettings.ValidationFlags = Schema.XmlSchemaValidationFlags.None
        XMLValidatorSettings.ValidationType = ValidationType.Schema
        Dim tr As StringReader = New StringReader(XMLFragmentString)
        Dim ElementName As String
        ' Kept True while pasted traits are read, and reset below after the Try block, so an error
        ' during reading still clears it.
        LoadingSaveData = True

        Try
            Using XMLValidator As XmlReader = XmlReader.Create(tr, XMLValidatorSettings)
                While XMLValidator.Read()
                    Select Case XMLValidator.NodeType


                        Case XmlNodeType.Element
                            ElementName = XMLValidator.Name.ToLower
                            Select Case ElementName
                                Case "attributes"
                                    Me.Item(ListTypes.Attributes) = True
                                    ' Attributes are read with the third argument False; every
                                    ' other list passes True.
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, False)

                                Case "cultures"
                                    Me.Item(ListTypes.Cultures) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "languages"
                                    Me.Item(ListTypes.Languages) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "advantages"
                                    Me.Item(ListTypes.Advantages) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "disadvantages"
                                    Me.Item(ListTypes.Disadvantages) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "quirks"
                                    Me.Item(ListTypes.Quirks) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "perks"
                                    Me.Item(ListTypes.Perks) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "skills"
                                    Me.Item(ListTypes.Skills) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "spells"
                                    Me.Item(ListTypes.Spells) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "equipment"
                                    Me.Item(ListTypes.Equipment) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "templates"
                                    Me.Item(ListTypes.Templates) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)

                                Case "features"
                                    Me.Item(ListTypes.Features) = True
                                    XMLReadTraitsFragment(XMLValidator.Name.ToLower, XMLValidator, True)


                            End Select
                        Case XmlNodeType.EndElement

                    End Select
                End While
            End Using
        Catch ex As Exception
            ' On a parse error the user is warned, and the traits added so far still go through
            ' the relinking below.
            Notify("An error occurred while pasting traits. Not everything may have been pasted as expected.", Priority.Red)
        End Try

        ' Collects, once each by CollectionKey, every trait that must be recalculated as a
        ' container after pasting.
        Dim FixContainerParentList As New SortedTraitCollection
        For Each CurrentTrait In charAddedItemsStack
            If CurrentTrait.ParentKey <> "" Then
                ' The stack is looked up with the ParentKey read from the fragment. If the parent
                ' was pasted too, the child is pointed at that parent's CollectionKey. For
                ' example, a parent found under "k5" whose CollectionKey is "k90" gives the child
                ' ParentKey "k90".
                If charAddedItemsStack.Contains(CurrentTrait.ParentKey) Then
                    Dim TempParentTrait As GCATrait = charAddedItemsStack.Item(CurrentTrait.ParentKey)
                    CurrentTrait.ParentKey = TempParentTrait.CollectionKey
                    If FixContainerParentList.Contains(TempParentTrait.CollectionKey) Then Continue For
                    FixContainerParentList.Add(TempParentTrait)
                Else
                    ' A parent absent from the pasted traits is not linked, so the child becomes a
                    ' top-level trait.
                    CurrentTrait.ParentKey = ""
                End If
            End If
        Next

        For Each CurrentTrait In charAddedItemsStack
            ' Pasted traits carrying a childrencosts tag are treated as containers and
            ' recalculated even when no pasted child points to them.
            If CurrentTrait.TagItem("childrencosts") <> "" Then
                If FixContainerParentList.Contains(CurrentTrait.CollectionKey) Then
                Else
                    FixContainerParentList.Add(CurrentTrait)
                End If
            End If
        Next

        For Each CurrentTrait In charAddedItemsStack
            ' Removes this tag from every pasted trait before the link-up, so child lists are
            ' rebuilt only by the AddChild calls below.
            CurrentTrait.DeleteTag("PendingChildKeyList")
            If CurrentTrait.ParentKey <> "" Then
                ' ParentKey now holds the parent's CollectionKey, the key the container list uses.
                ' Each pasted child is therefore registered with its pasted parent.
                If FixContainerParentList.Contains(CurrentTrait.ParentKey) Then
                    Dim TempParentTrait As GCATrait = FixContainerParentList.Item(CurrentTrait.ParentKey)
                    TempParentTrait.AddChild(CurrentTrait.CollectionKey)

                End If
            End If
        Next

        ' The stack is cleared so the next paste starts with no leftover traits.
        charAddedItemsStack.Clear()
        LoadingSaveData = False

        ' Containers are recalculated only after every child is attached, so totals that depend on
        ' children see the full set.
        For Each CurrentTrait In FixContainerParentList
            CurrentTrait.Calculate()
        Next

        TrickleRecalcItems()
    End Sub

    ''' <summary>
    ''' Adds a new mode to a trait from a pasted fragment. Values gathered from each extended
    ''' element become the tags of a new Mode built for the trait, which is then added to the
    ''' trait's modes. This routine has no Try block, so a parse error propagates to the caller and
    ''' no mode is added.
    ''' </summary>
    Public Sub XMLInsertModeFragment(ByVal XMLFragmentString As String, ByVal Trait As GCATrait)
        Dim ElementName As String
        Dim ModValues As New Dictionary(Of String, String)

        Dim myschema As New System.Xml.Schema.XmlSchema
        Dim SchemaReader As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "gca5.xsd")
        SchemaReader.Close()
        Dim SchemaValidations As System.Xml.Schema.ValidationEventHandler = New System.Xml.Schema.ValidationEventHandler(AddressOf XMLSchemaReadingHandler)
        Dim XMLValidatorSettings As XmlReaderSettings = New XmlReaderSettings
        XMLValidatorSettings.ConformanceLevel = ConformanceLevel.Fragment
        XMLValidatorSettings.ValidationFlags = Schema.XmlSchemaValidationFlags.None
        XMLValidatorSettings.ValidationType = ValidationType.Schema
        Dim tr As StringReader = New StringReader(XMLFragmentString)

        Using XMLValidator As XmlReader = XmlReader.Create(tr, XMLValidatorSettings)
            While XMLValidator.Read()
                Select Case XMLValidator.NodeType

                    Case XmlNodeType.Element
                        ElementName = XMLValidator.Name.ToLower
                        Select Case ElementName
                            Case "extended"
                                ' XMLReadExtendedBlock fills ModValues with name/value pairs read
                                ' from the extended element.
                                Me.XMLReadExtendedBlock(XMLValidator, ModValues)
                        End Select
                    Case XmlNodeType.EndElement
                        Select Case XMLValidator.Name
                            ' Reading ends at a closing tags element, matched case-sensitively, or
                            ' else at the end of the fragment.
                            Case "tags"
                                Exit While
                        End Select

                End Select
            End While
        End Using

        Dim ElementValue As String = ""
        Dim TKVP As KeyValuePair(Of String, String)
        Dim CurrentMode As New Mode(Trait)
        ' Every gathered pair becomes a tag on the mode. If nothing was gathered, a mode with no
        ' tags is still added.
        For Each TKVP In ModValues
            CurrentMode.TagItem(TKVP.Key) = TKVP.Value
        Next

        Trait.Modes.AddMode(CurrentMode)
    End Sub
End Class
