' Loads a character from XML by walking a forward-only XmlReader node by node. XMLRead is the
' top-level loop: each known section element is passed to a block reader, which consumes the
' reader up to that section's own end tag and then hands control back. Any other element name is
' remembered so that the text or CDATA node after it can be assigned to a simple property. Most
' block readers work the same way: check a count attribute, build one object per matching child
' element, let that object read itself, and add it to a collection on the character. After the
' loop, images from a shared body image store replace the default and loadout body images wherever
' their keys match.
Imports System
Imports System.Xml
Partial Public Class GCACharacter
    Implements ITaggedObject

#Region "XML Load"

    ''' <summary>
    ''' Runs until the end element named "character" or the end of the stream, and always returns
    ''' True. Each section case logs the section name and advances the engine's progress step before
    ''' delegating, so progress moves once per section found in the file. Section readers leave the
    ''' reader on their closing tag, and this loop carries on from there.
    ''' </summary>
    Private Function XMLRead(ByVal Reader As XmlReader) As Boolean

        ' Holds the lowercased name of the most recent element that is not a section. Text and
        ' CDATA nodes are matched against it, and it is not cleared at end tags.
        Dim CurrName As String = ""
        Dim CurrValue As String
        ' NewColl and NewName are only used by the library section.
        Dim NewColl As Microsoft.VisualBasic.Collection
        Dim NewName As String
        ' NewBodyImage and NewLoadOut are used for the base64 body image and for the store pass
        ' after the loop.
        Dim NewBodyImage As Drawing.Bitmap
        Dim NewLoadOut As LoadOut

        While Reader.Read

            Select Case Reader.NodeType
                Case XmlNodeType.Element : 'The node is an element.
                    ' Section matching is case-insensitive because the name is lowercased. The end
                    ' test for "character" further down compares the name as written.
                    Select Case Reader.Name.ToLower
                        Case "attributes", "cultures", "languages", "advantages", "disadvantages", "quirks", "perks"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            ' The lowercased element name becomes the closing tag that the traits
                            ' reader waits for. For example, a "skills" section is read until the
                            ' end element named "skills".
                            XMLReadTraitsBlock(Reader.Name.ToLower, Reader)
                        Case "features"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadTraitsBlock(Reader.Name.ToLower, Reader)
                        Case "skills", "spells", "equipment", "templates"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadTraitsBlock(Reader.Name.ToLower, Reader)
                        Case "author"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadAuthor(Reader)
                        Case "system"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadSystem(Reader)
                        Case "library"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            ' A fresh empty name and collection are made for every library
                            ' section, so no earlier library section's values are carried into the
                            ' call.
                            NewName = ""
                            NewColl = New Microsoft.VisualBasic.Collection
                            XMLReadLibrary(Reader, NewName, NewColl)
                        Case "settings"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadSettings(Reader)
                        Case "output"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadOutput(Reader)
                        Case "vitals"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadVitals(Reader)
                        Case "basicdefense"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadBasicDefense(Reader)
                        Case "body"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            ' A new Body replaces the default before it reads itself. It is then
                            ' named from DefaultBodyType, and the "bodytype" text case also
                            ' renames DefaultBody. Either order of the two elements therefore
                            ' leaves the body named after the body type.
                            DefaultBody = New Body
                            DefaultBody.XMLRead(Reader)
                            DefaultBody.Name = DefaultBodyType
                        Case "hitlocationtable"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            DefaultHitTable = New HitLocationTable
                            DefaultHitTable.XMLRead(Reader)
                        Case "tags"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            ' The tag dictionary is replaced before reading, so tags from the file
                            ' replace any existing tags rather than being merged with them.
                            Tags = New Dictionary(Of String, String)
                            XMLReadTagsBlock(Reader)
                        Case "messages"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadMessagesBlock(Reader)
                        Case "loadouts"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadLoadOutsBlock(Reader)
                        Case "transforms"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadTransformsBlock(Reader)
                        Case "campaign"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            ' Campaign is reset using the current Settings before it reads. A
                            ' settings section that appears earlier in the file is therefore
                            ' already applied when this runs.
                            Campaign.Clear(Settings)
                            Campaign.XMLRead(Reader)
                        Case "basicdamages"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadBasicDamagesBlock(Reader)
                        Case "damagebreaks"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadDamageBreaksBlock(Reader)
                        Case "skilltypes"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadSkillTypesBlock(Reader)
                        Case "groups"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadGroupsBlock(Reader)
                        Case "categories"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadCategoriesBlock(Reader)
                        Case "symbols"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadSymbolsBlock(Reader)
                        Case "bonusclasses"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            XMLReadBonusClassesBlock(Reader)
                        Case "bodyimagestore"
                            WorkPrint(Indent(1) & "Reading section " & Reader.Name, Priority.None)
                            EngineConfig.WorkingNextStep()
                            ' The store is passed its own closing element name, so it can stop
                            ' reading at "bodyimagestore".
                            BodyImageStore.XMLRead(Reader, "bodyimagestore")
                        Case Else
                            ' Unrecognised elements only record their name. The value arrives in
                            ' the next Text or CDATA node and is handled below.
                            CurrName = Reader.Name.ToLower
                    End Select
                Case XmlNodeType.Text
                    CurrValue = Reader.Value
                    Select Case CurrName
                        Case "inplay"
                            ' Only the exact text "0" clears InPlay. Any other text, such as "1",
                            ' "no" or "false", sets it to True.
                            If CurrValue = "0" Then
                                InPlay = False
                            Else
                                InPlay = True
                            End If
                        Case "name"
                            Name = CurrValue
                        Case "player"
                            Player = CurrValue
                        Case "race"
                            Race = CurrValue
                        Case "height"
                            Height = CurrValue
                        Case "weight"
                            Weight = CurrValue
                        Case "age"
                            Age = CurrValue
                        Case "appearance"
                            Appearance = CurrValue
                        Case "bodytype"
                            ' Sets both the stored body type and the current default body's name,
                            ' so they agree even when the body section was read first.
                            DefaultBodyType = CurrValue
                            DefaultBody.Name = DefaultBodyType
                        Case "bodyimagefile"
                            DefaultBodyImage.FileName = CurrValue
                        Case "portraitfile"
                            Portrait = CurrValue
                        Case "charactersheet"
                            pPrintSheet = CurrValue
                        Case "altcharactersheet"
                            ' Each altcharactersheet element adds one entry. Clearing CurrName
                            ' means later text nodes are not added again until a new element is
                            ' seen.
                            AltPrintSheetsAdd(CurrValue)
                            CurrName = ""
                        Case "exportsheet"
                            pExportSheet = CurrValue
                        Case "altexportsheet"
                            ' Works the same way as altcharactersheet: one entry per element, then
                            ' the name is cleared.
                            AltExportSheetsAdd(CurrValue)
                            CurrName = ""
                        Case "currentloadout"
                            CurrentLoadout = CurrValue
                        Case "currenttransform"
                            CurrentTransform = CurrValue
                        Case "parryidkey"
                            ' CLng raises an error on text that is not numeric. The Val calls on
                            ' the score lines instead return the leading number or 0: "12abc"
                            ' gives 12 and "abc" gives 0.
                            ParryIDKey = CLng(CurrValue)
                        Case "parryusing"
                            ParryUsing = CurrValue
                        Case "parryscore"
                            ParryScore = Val(CurrValue)
                        Case "blockidkey"
                            BlockIDKey = CLng(CurrValue)
                        Case "blockusing"
                            BlockUsing = CurrValue
                        Case "blockscore"
                            BlockScore = Val(CurrValue)
                    End Select
                ' Description, notes and the body image are stored as CDATA. Plain text nodes
                ' under those names are not picked up here.
                Case XmlNodeType.CDATA
                    Select Case CurrName
                        Case "description"
                            Description = Reader.Value
                        Case "notes"
                            Notes = Reader.Value
                        Case "bodyimage"
                            CurrValue = Reader.Value
                            ' The CDATA holds a base64 string, which is decoded to a bitmap and
                            ' set as the default body image.
                            NewBodyImage = Base64StringToBitmap(CurrValue)
                            DefaultBodyImage.Image = NewBodyImage
                    End Select
                Case XmlNodeType.EndElement
                    ' Stops the main loop on the character's end tag. Any nodes after it are left
                    ' unread.
                    If Reader.Name = "character" Then Exit While
            End Select
        End While
        WorkPrint(Indent(1) & "All sections read.", Priority.None)

        ' Runs only after every section has been read, so the default body image file name and all
        ' loadouts are already in place. The store is keyed by the default image's fully qualified
        ' file name and by each loadout image's CollectionKey. Images with no matching key keep
        ' whatever was read for them.
        If BodyImageStore.Count > 0 Then
            WorkPrint(Indent(1) & "Filling Body images.", Priority.None)
            CurrValue = DefaultBodyImage.FullyQualifiedFileName
            If BodyImageStore.Contains(CurrValue) Then
                DefaultBodyImage = BodyImageStore.Item(CurrValue)
            End If
            For Each NewLoadOut In LoadOuts
                CurrValue = NewLoadOut.BodyImage.CollectionKey
                If BodyImageStore.Contains(CurrValue) Then
                    NewLoadOut.BodyImage = BodyImageStore.Item(CurrValue)
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads one trait section. A count attribute that is missing, non-numeric or "0" gives 0
    ''' through Val, and the block is skipped without moving the reader. Otherwise the count is used
    ''' only as a non-zero test: every "trait" child is read, whatever number the attribute states.
    ''' For example, count="3" with five trait children reads all five.
    ''' </summary>
    Private Function XMLReadTraitsBlock(ByVal ClosingBlock As String, ByVal Reader As XmlReader) As Boolean

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewTrait As GCATrait
        Dim NewBonus As Bonus

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            ' Makes sure the reader sits on the section element itself before Read steps into its
            ' children.
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "trait" Then
                            ' Owner is set before the trait reads itself, so the trait has its
                            ' character during XMLRead.
                            NewTrait = New GCATrait
                            NewTrait.Owner = Me
                            NewTrait.XMLRead(Reader, False)
                            ' Each trait goes into the full item list, the list for its own item
                            ' type and the viewports, and its affects links are built before the
                            ' next trait is read.
                            Items.Add(NewTrait)
                            ItemsByType(NewTrait.ItemType).Add(NewTrait)
                            Viewports.AddItemToViewports(NewTrait)
                            CreateAffectsLinks(NewTrait)
                            'can we recalc?
                            For Each NewBonus In CachedBonuses
                                CreateBonusAffectsLinks(NewBonus)
                                PushRecalcBonus(NewBonus)
                            Next
                            For Each NewBonus In CachedConditionals
                                CreateConditionalAffectsLinks(NewBonus)
                                PushRecalcBonus(NewBonus)
                            Next
                            CachedBonuses.Clear()
                            CachedConditionals.Clear()
                        End If
                    Case XmlNodeType.EndElement
                        ' Only the matching closing tag ends the block. Other end tags, including
                        ' each trait's own, are passed over.
                        If Reader.Name = ClosingBlock Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False if the manager rejected any transform. The return value is not used by
    ''' XMLRead.
    ''' </summary>
    Private Function XMLReadTransformsBlock(ByVal Reader As XmlReader) As Boolean

        ' The manager is replaced before the count is checked, so a section with count 0 or no
        ' count leaves the character with an empty TransformManager.
        Transforms = New TransformManager(Me)

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewTran As Transform
        Dim AllAdded As Boolean = True

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "transform" Then
                            NewTran = New Transform
                            NewTran.Owner = Me
                            ' Owner is set before the transform reads itself, as with traits.
                            NewTran.XMLRead(Reader)
                            ' A rejected transform is skipped and the block is still read through
                            ' its end tag, after which False is returned.
                            If Not Transforms.Add(NewTran) Then AllAdded = False
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "transforms" Then Exit While
                End Select
            End While
        End If
        Return AllAdded
    End Function

    ''' <summary>
    ''' Returns False if any loadout was rejected. XMLRead ignores the result.
    ''' </summary>
    Private Function XMLReadLoadOutsBlock(ByVal Reader As XmlReader) As Boolean

        ' As with transforms, an empty block still replaces the manager, and a rejected loadout
        ' is skipped and makes the block return False once read through.
        LoadOuts = New LoadOutManager(Me)

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewLoadOut As LoadOut
        Dim AllAdded As Boolean = True

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "loadout" Then
                            NewLoadOut = New LoadOut
                            NewLoadOut.Owner = Me
                            ' Each loadout reads itself with its owner already set. The body image
                            ' store pass in XMLRead later swaps its BodyImage by key.
                            NewLoadOut.XMLRead(Reader)
                            If Not LoadOuts.Add(NewLoadOut) Then AllAdded = False
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "loadouts" Then Exit While
                End Select
            End While
        End If
        Return AllAdded
    End Function

    ''' <summary>
    ''' Collects a reference key for every "item" element until the end tag named BlockName, and
    ''' does not use a count attribute. Each key is "k" plus the idkey attribute: idkey="12" gives
    ''' "k12", and a missing idkey gives "k". Entries are added with no collection key, so
    ''' duplicates are kept.
    ''' </summary>
    Public Function XMLReadItemReferences(ByVal BlockName As String, ByVal Reader As XmlReader) As Microsoft.VisualBasic.Collection

        Dim CurrName As String = ""
        Dim NewKey As String = ""
        Dim NewColl As New Microsoft.VisualBasic.Collection

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element : 'The node is an element.
                    ' Element names other than item are recorded, but text nodes are ignored in
                    ' this overload, so the name has no effect here.
                    CurrName = ""
                    If Reader.Name = "item" Then
                        NewKey = Reader.GetAttribute("idkey")
                        NewColl.Add("k" & NewKey, Nothing, Nothing, Nothing)
                        Reader.MoveToElement()
                    Else
                        CurrName = Reader.Name
                    End If
                Case XmlNodeType.Text
                Case XmlNodeType.EndElement
                    If Reader.Name = BlockName Then Exit While
            End Select
        End While
        Return NewColl
    End Function

    ''' <summary>
    ''' Works like the other overload, and also saves the text of child elements named ByTag into
    ''' TagCollection. Each such value is keyed by the most recent item's key. For example, item
    ''' idkey="7" followed by a ByTag element with text "Sword" adds "Sword" under "k7". A second
    ''' such text for the same item would add a duplicate key, which Collection.Add rejects with an
    ''' error.
    ''' </summary>
    Public Function XMLReadItemReferences(ByVal BlockName As String, ByVal ByTag As String, ByVal TagCollection As Microsoft.VisualBasic.Collection, ByVal Reader As XmlReader) As Microsoft.VisualBasic.Collection

        Dim CurrName As String = ""
        Dim NewKey As String = ""
        Dim NewColl As New Microsoft.VisualBasic.Collection
        Dim CurrValue As String

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element : 'The node is an element.
                    ' Resetting on every element means only text directly inside a non-item
                    ' element counts. Text directly under an item is ignored.
                    CurrName = ""
                    If Reader.Name = "item" Then
                        NewKey = Reader.GetAttribute("idkey")
                        NewColl.Add("k" & NewKey, Nothing, Nothing, Nothing)
                        Reader.MoveToElement()
                    Else
                        CurrName = Reader.Name
                    End If
                Case XmlNodeType.Text
                    CurrValue = Reader.Value
                    If CurrName = ByTag Then
                        ' NewKey still holds the last item's idkey, so the value is tied to the
                        ' item that came before this element.
                        TagCollection.Add(CurrValue, "k" & NewKey)
                    End If
                Case XmlNodeType.EndElement
                    If Reader.Name = BlockName Then Exit While
            End Select
        End While
        Return NewColl
    End Function

    ''' <summary>
    ''' The group collection reads the whole section itself and is expected to stop at its own
    ''' closing tag.
    ''' </summary>
    Private Function XMLReadGroupsBlock(ByVal Reader As XmlReader) As Boolean

        Groups.XMLRead(Reader)
        Return True
    End Function

    Private Function XMLReadBasicDamagesBlock(ByVal Reader As XmlReader) As Boolean

        ' The list is cleared before the count check. A section with count 0 still empties the
        ' existing basic damages.
        BasicDamageList.Clear()

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewDamage As BasicDamage

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "basicdamage" Then
                            NewDamage = New BasicDamage
                            NewDamage.XMLRead(Reader)
                            ' Entries are appended in file order with no key.
                            BasicDamageList.Add(NewDamage)
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "basicdamages" Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

    Private Function XMLReadCategoriesBlock(ByVal Reader As XmlReader) As Boolean

        ' The category collection is replaced before the count check, so an empty section leaves
        ' no categories.
        Cats = New SortedCatCollection

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewCat As Category

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "category" Then
                            NewCat = New Category
                            NewCat.XMLRead(Reader)
                            Cats.Add(NewCat)
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "categories" Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

    Private Function XMLReadMessagesBlock(ByVal reader As XmlReader) As Boolean

        ' Messages are replaced with a new collection even when the section's count is 0.
        Messages = New Microsoft.VisualBasic.Collection

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewMsg As Message

        'get stated count
        Count = reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            reader.MoveToElement()
            While reader.Read
                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        If reader.Name = "message" Then
                            NewMsg = New Message
                            NewMsg.XMLRead(reader)
                            ' Messages are keyed by their CollectionKey. Two messages with the
                            ' same key make Collection.Add raise an error.
                            Messages.Add(NewMsg, NewMsg.CollectionKey)
                        End If
                    Case XmlNodeType.EndElement
                        If reader.Name = "messages" Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pairs each tagname text with the next tagvalue text and sets the tag through TagItem. Curr
    ''' records which kind of element the next text belongs to: 1 for a name, 2 for a value, 0 for
    ''' anything else. For example, tagname "Era" followed by tagvalue "Modern" sets TagItem("Era")
    ''' to "Modern".
    ''' </summary>
    Private Function XMLReadTagsBlock(ByVal reader As XmlReader) As Boolean

        Dim Curr As Integer
        Dim CurrKey As String = ""

        While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element : 'The node is an element.
                    Select Case reader.Name
                        Case "tagname"
                            Curr = 1
                        Case "tagvalue"
                            Curr = 2
                        Case Else
                            ' Any other element, such as a wrapper around each pair, drops a
                            ' pending name. A value is only ever paired with a name inside the
                            ' same pair.
                            CurrKey = ""
                            Curr = 0
                    End Select
                Case XmlNodeType.Text
                    Select Case Curr
                        Case 1
                            CurrKey = reader.Value
                        Case 2
                            ' A value with no name before it is dropped. After a value the state
                            ' resets, so one name is used for only one value.
                            If CurrKey <> "" Then
                                Me.TagItem(CurrKey) = reader.Value
                            End If
                            CurrKey = ""
                            Curr = 0
                    End Select
                Case XmlNodeType.EndElement
                    If reader.Name = "tags" Then Exit While
            End Select
        End While
        Return True
    End Function

    Private Function XMLReadDamageBreaksBlock(ByVal Reader As XmlReader) As Boolean

        ' Existing damage breaks are cleared before the count check, as with basic damages.
        DamageBreaks.Clear()

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewBreak As DamageBreak

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "damagebreak" Then
                            NewBreak = New DamageBreak
                            NewBreak.XMLRead(Reader)
                            ' Breaks are appended in file order.
                            DamageBreaks.Add(NewBreak)
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "damagebreaks" Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

    ''' <summary>
    ''' Symbols is not cleared first, so symbols from the file are added to whatever the collection
    ''' already holds.
    ''' </summary>
    Private Function XMLReadSymbolsBlock(ByVal Reader As XmlReader) As Boolean

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewSym As FlagSymbol

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "symbol" Then
                            NewSym = New FlagSymbol
                            NewSym.XMLRead(Reader)
                            ' Each symbol is keyed by its Name.
                            Symbols.Add(NewSym, NewSym.Name)
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "symbols" Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

    ''' <summary>
    ''' Bonus classes are added to the existing collection without clearing it. Each is keyed by its
    ''' CollectionKey.
    ''' </summary>
    Private Function XMLReadBonusClassesBlock(ByVal Reader As XmlReader) As Boolean

        Dim Count As String = ""
        Dim i As Integer = 0
        Dim NewBC As BonusClass

        'get stated count
        Count = Reader.GetAttribute("count")
        i = Val(Count)

        'process items
        If i <> 0 Then
            Reader.MoveToElement()
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        If Reader.Name = "bonusclass" Then
                            NewBC = New BonusClass
                            NewBC.XMLRead(Reader)
                            ' Unlike traits and transforms, Owner is set only after the bonus
                            ' class has read itself. The owner is therefore not available during
                            ' its XMLRead.
                            NewBC.Owner = Me
                            BonusClasses.Add(NewBC, NewBC.CollectionKey)
                        End If
                    Case XmlNodeType.EndElement
                        If Reader.Name = "bonusclasses" Then Exit While
                End Select
            End While
        End If
        Return True
    End Function

#End Region

End Class
