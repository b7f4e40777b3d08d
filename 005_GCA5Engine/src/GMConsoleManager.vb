' Keeps the GM console's ordered set of cards, each a GMConsoleContainer stored in a VB Collection
' under its CollectionKey, and handles adding, reordering, duplicating and removing them.
' AddCharacterCard builds a card for a character either from a layout stored on the character or
' from a default four-column layout, with header colors taken in turn from two parallel color
' lists. Duplication copies a card and places the copies according to DuplicationRules. XMLWrite
' and XMLRead save and restore the cards inside a gmconsole element, and each card writes and
' reads its own consolecharacterblock element.
Imports System.Text
Imports System.Xml
Imports System.Math
Imports System.Drawing
Imports System.IO
Imports GCA5Engine.modTools
Imports GCA5Engine.modHelperFunctions

<System.Serializable()> Public Class GMConsoleManager
#Region "Members"
    ''' <summary>
    ''' Works in parallel with DefaultForeColors. The same index in both lists gives one header's
    ''' background and text color.
    ''' </summary>
    Private DefaultBackColors As New Collection
    Private DefaultForeColors As New Collection
    ''' <summary>
    ''' 1-based position in the color lists for the next default card. It advances after each
    ''' default card and wraps back to 1.
    ''' </summary>
    Private ColorIndex As Integer = 1
    Private MyCards As New Collection
#End Region

#Region "Accessors"
    Public ReadOnly Property Cards() As Collection
        Get
            Return MyCards
        End Get
    End Property
#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Fills a card with four columns. Column one holds attributes. Column two holds adjustments,
    ''' then history. Column three holds trait lists for advantages with perks, then disadvantages
    ''' with quirks. Column four holds skills, then spells. Each trait list block gets one extra
    ''' unit of trailing space.
    ''' </summary>
    Private Sub GetDefaultConsoleCharacterBlock(ByVal newConsoleBlock As GMConsoleContainer)
        Dim newConsoleItem As New GMConsoleItem
        Dim newTraitCollection As Collection
        Dim newTraitList As GMConsoleItemTraitList
        Dim newColumn As New GMConsoleColumn

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.Attributes
        newColumn.Blocks.Add(newConsoleItem)
        newConsoleBlock.Columns.Add(newColumn)

        ' The same variable is reused for each new column. The previous column object is already
        ' held by the card's Columns, so reassigning it does not lose that column.
        newColumn = New GMConsoleColumn

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.Adjustments
        newColumn.Blocks.Add(newConsoleItem)

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.History
        newColumn.Blocks.Add(newConsoleItem)
        newConsoleBlock.Columns.Add(newColumn)

        newColumn = New GMConsoleColumn
        newTraitList = New GMConsoleItemTraitList
        newTraitCollection = New Collection
        newTraitCollection.Add(TraitTypes.Ads)
        newTraitCollection.Add(TraitTypes.Perks)
        newTraitList.ListTypes = newTraitCollection

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.TraitList
        newConsoleItem.AdditionalTrailingSpace = 1
        newConsoleItem.TraitListBlock = newTraitList
        newColumn.Blocks.Add(newConsoleItem)

        newTraitList = New GMConsoleItemTraitList
        newTraitCollection = New Collection
        newTraitCollection.Add(TraitTypes.Disads)
        newTraitCollection.Add(TraitTypes.Quirks)
        newTraitList.ListTypes = newTraitCollection

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.TraitList
        newConsoleItem.AdditionalTrailingSpace = 1
        newConsoleItem.TraitListBlock = newTraitList
        newColumn.Blocks.Add(newConsoleItem)
        newConsoleBlock.Columns.Add(newColumn)

        newColumn = New GMConsoleColumn
        newTraitList = New GMConsoleItemTraitList
        newTraitCollection = New Collection
        newTraitCollection.Add(TraitTypes.Skills)
        newTraitList.ListTypes = newTraitCollection

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.TraitList
        newConsoleItem.AdditionalTrailingSpace = 1
        newConsoleItem.TraitListBlock = newTraitList
        newColumn.Blocks.Add(newConsoleItem)

        newTraitList = New GMConsoleItemTraitList
        newTraitCollection = New Collection
        newTraitCollection.Add(TraitTypes.Spells)
        newTraitList.ListTypes = newTraitCollection

        newConsoleItem = New GMConsoleItem
        newConsoleItem.BlockType = ConsoleBlockType.TraitList
        newConsoleItem.AdditionalTrailingSpace = 1
        newConsoleItem.TraitListBlock = newTraitList
        newColumn.Blocks.Add(newConsoleItem)
        newConsoleBlock.Columns.Add(newColumn)
    End Sub
#End Region

#Region "Public Functions"
#Region "Internal Object Handling"
    Public Sub New()
        InitData()
    End Sub
    ''' <summary>
    ''' Starts a fresh, empty card collection and resets the color rotation to the first pair. The
    ''' fore colors line up by index with the back colors, for example Gold with Black and Red with
    ''' White.
    ''' </summary>
    Private Sub InitData()
        MyCards = New Collection
        ColorIndex = 1
        DefaultBackColors.Add(Color.Red)
        DefaultBackColors.Add(Color.Orange)
        DefaultBackColors.Add(Color.Gold)
        DefaultBackColors.Add(Color.Green)

        DefaultBackColors.Add(Color.Blue)
        DefaultBackColors.Add(Color.Indigo)
        DefaultBackColors.Add(Color.Violet)

        DefaultForeColors.Add(Color.White)
        DefaultForeColors.Add(Color.White)
        DefaultForeColors.Add(Color.Black)
        DefaultForeColors.Add(Color.White)

        DefaultForeColors.Add(Color.White)
        DefaultForeColors.Add(Color.White)
        DefaultForeColors.Add(Color.Black)
    End Sub
    Public Sub Clear()
        InitData()
    End Sub
#End Region

    ''' <summary>
    ''' Checks membership by CollectionKey, not by object reference. A different object with the
    ''' same key counts as present.
    ''' </summary>
    Public Function ContainsCard(ByVal Card As GMConsoleContainer) As Boolean
        If Me.MyCards.Contains(Card.CollectionKey) = True Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Collection.Add raises an error if a card with the same key is already present, so the same
    ''' card cannot be added twice.
    ''' </summary>
    Public Sub AddCard(ByVal Card As GMConsoleContainer)
        If Card Is Nothing Then Exit Sub
        Me.MyCards.Add(Card, Card.CollectionKey)
    End Sub
    ''' <summary>
    ''' The anchor card must already be in the collection, because its key is used as the After
    ''' position.
    ''' </summary>
    Public Sub AddCardAfter(ByVal Card As GMConsoleContainer, ByVal AfterThisCard As GMConsoleContainer)
        If Card Is Nothing Then Exit Sub
        If AfterThisCard Is Nothing Then Exit Sub
        Me.MyCards.Add(Card, Card.CollectionKey, , AfterThisCard.CollectionKey)
    End Sub
    Public Sub AddCardAtFront(ByVal Card As GMConsoleContainer)
        If Card Is Nothing Then Exit Sub
        ' Inserts before position 1, so the card becomes the first item.
        Me.MyCards.Add(Card, Card.CollectionKey, 1)
    End Sub
    Public Sub RemoveCard(ByVal Card As GMConsoleContainer)
        If Card Is Nothing Then Exit Sub
        ' Removes by key. Collection.Remove raises an error if the key is not present.
        Me.MyCards.Remove(Card.CollectionKey)
    End Sub
    Public Sub ClearCards()
        Me.MyCards.Clear()
    End Sub
    ''' <summary>
    ''' Does nothing unless the source card is already in this manager. Each copy is a fresh
    ''' container filled by CopyTo, titled from the DuplicateName template and optionally cleared of
    ''' adjustments and rolls. Because every copy is inserted directly after the original, with
    ''' DuplicateCount 3 the order becomes original, copy 3, copy 2, copy 1.
    ''' </summary>
    Public Sub DuplicateCard(ByVal Card As GMConsoleContainer, ByVal DupeRules As DuplicationRules, Optional ByVal MarkAsDupe As Boolean = True)
        Dim i As Integer
        Dim newCard As GMConsoleContainer
        Dim newName As String

        If Card Is Nothing Then Exit Sub
        If Me.MyCards.Contains(Card.CollectionKey) Then
            For i = 1 To DupeRules.DuplicateCount
                newCard = New GMConsoleContainer
                Card.CopyTo(newCard)
                newCard.IsDuplicate = MarkAsDupe
                'Name templating For dupe title
                newName = DupeRules.DuplicateName
                ' Templates with no % sign are used as the title unchanged, without any token
                ' replacement.
                If InStr(newName, "%") > 0 Then
                    ReplaceAll(newName, "%name%", newCard.Character.Name)
                    ReplaceAll(newName, "%fullname%", newCard.Character.FullName)
                    ReplaceAll(newName, "%player%", newCard.Character.Player)
                    ReplaceAll(newName, "%num%", i.ToString)
                    ReplaceAll(newName, "%count%", DupeRules.DuplicateCount.ToString)
                End If
                newCard.Title = newName

                ' Clearing history means the copies start with no adjustments and no rolls, rather
                ' than carrying over the original's.
                If DupeRules.ClearHistory = True Then
                    newCard.ResetAdjustments()
                    newCard.ResetRolls()
                End If

                'Add it
                If DupeRules.DuplicateInsertAfterCurrent = True Then
                    'Add after this card
                    Me.AddCardAfter(newCard, Card)
                ElseIf DupeRules.DuplicateInsertAtFront = True Then
                    'Add at the front
                    Me.AddCardAtFront(newCard)
                Else
                    'Add at the end
                    Me.AddCard(newCard)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' A simpler copy with no renaming and no history clearing; every copy is appended at the end.
    ''' NumberOfDuplicates of zero or less makes no copies.
    ''' </summary>
    Public Sub DuplicateCard(ByVal Card As GMConsoleContainer, Optional ByVal MarkAsDupe As Boolean = True, Optional ByVal NumberOfDuplicates As Integer = 1)
        Dim i As Integer
        Dim newCard As GMConsoleContainer
        If Card Is Nothing Then Exit Sub
        If Me.MyCards.Contains(Card.CollectionKey) Then
            For i = 1 To NumberOfDuplicates
                newCard = New GMConsoleContainer
                Card.CopyTo(newCard)
                newCard.IsDuplicate = MarkAsDupe
                Me.AddCard(newCard)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes the character's own cards, matched by IDKey, and also any card that has no character
    ''' attached.
    ''' </summary>
    Public Sub RemoveAllCardsForCharacter(ByVal Character As GCACharacter)
        Dim Card As GMConsoleContainer
        If Character Is Nothing Then Exit Sub
        For Each Card In MyCards
            If Card.Character Is Nothing Then
                Call RemoveCard(Card)
            Else
                If Card.Character.IDKey = Character.IDKey Then
                    Call RemoveCard(Card)
                End If
            End If
        Next
    End Sub
    Public Sub CardToFront(ByVal Card As GMConsoleContainer)
        If Card Is Nothing Then Exit Sub
        MyCards.Remove(Card.CollectionKey)
        Me.MyCards.Add(Card, Card.CollectionKey, 1)
    End Sub
    ''' <summary>
    ''' After removal the count is one lower, so inserting after position Count puts the card last.
    ''' For example, with five cards, removing one leaves four and the card goes back in after the
    ''' fourth.
    ''' </summary>
    Public Sub CardToBack(ByVal Card As GMConsoleContainer)
        If Card Is Nothing Then Exit Sub
        MyCards.Remove(Card.CollectionKey)
        Me.MyCards.Add(Card, Card.CollectionKey, , MyCards.Count)
    End Sub
    ''' <summary>
    ''' Adds at most one card per character, matched by IDKey. If a matching card exists, the method
    ''' returns before changing anything, including the removal of character-less cards.
    ''' </summary>
    Public Sub AddCharacterCard(ByVal Character As GCACharacter)
        Dim DoNotAdd As Boolean = False
        Dim ExistingCard As GMConsoleContainer
        Dim NewCard As GMConsoleContainer
        Dim OldCard As GMConsoleContainer
        Dim CardsToRemove As New Collection

        If Character Is Nothing Then Exit Sub

        'Exit if we already have a card for the same character
        For Each ExistingCard In MyCards
            ' Cards with no character are only gathered here and removed after the loop, so the
            ' collection is not changed while it is being enumerated.
            If ExistingCard.Character Is Nothing Then
                CardsToRemove.Add(ExistingCard)
            Else
                If ExistingCard.Character.IDKey = Character.IDKey Then
                    Exit Sub
                End If
            End If
        Next
        For Each OldCard In CardsToRemove
            Me.MyCards.Remove(OldCard.CollectionKey)
        Next

        If Not DoNotAdd Then
            'Add New Card
            NewCard = New GMConsoleContainer
            NewCard.Character = Character
            'Default Version
            If Character.TagItem("partyconsole") <> "" Then
                NewCard.ReadDataFromCharacter()
                NewCard.SetCurrentValues()
            Else
                GetDefaultConsoleCharacterBlock(NewCard)
                NewCard.HeaderForeColor = DefaultForeColors.Item(ColorIndex)
                NewCard.HeaderBackColor = DefaultBackColors.Item(ColorIndex)
                NewCard.BoxColor = DefaultBackColors.Item(ColorIndex)
                ' The index wraps as soon as it passes the end of either list. For example, with
                ' seven pairs, the eighth default card uses pair 1 again.
                ColorIndex += 1
                If ColorIndex > DefaultBackColors.Count OrElse ColorIndex > DefaultForeColors.Count Then
                    ColorIndex = 1
                End If
            End If
            AddCard(NewCard)
        End If
    End Sub
#End Region

#Region "Xml"
    ''' <summary>
    ''' The cards element and its count attribute are written only when there is at least one card.
    ''' An empty manager writes just an empty gmconsole element.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Dim card As GMConsoleContainer
        Writer.WriteStartElement("gmconsole")

        If Cards.Count > 0 Then
            Writer.WriteStartElement("cards")
            Writer.WriteAttributeString("count", Cards.Count.ToString)

            For Each card In MyCards
                Call card.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Reads until the gmconsole end tag. Each cards element is handed to XMLReadCards, and text in
    ''' any other element is ignored. Cards read are added to those already held, so call Clear
    ''' first to replace them.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        Dim CName As String = ""
        Dim CData As String

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "cards"
                            'read
                            Call XMLReadCards(Reader.Name.ToLower, Reader)
                        Case Else
                            CName = Reader.Name
                    End Select
                Case XmlNodeType.Text
                    CData = Reader.Value
                    Select Case CName
                        Case ""
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "gmconsole" Then
                        Exit While
                    End If
            End Select
        End While
        Return True
    End Function
    ''' <summary>
    ''' The count attribute is used only to spot an empty block. The cards themselves are read one
    ''' per consolecharacterblock element until the closing end tag, so the actual number read can
    ''' differ from the count.
    ''' </summary>
    Private Function XMLReadCards(ByVal ClosingBlock As String, ByVal Reader As System.Xml.XmlReader) As Boolean
        Dim s As String = ""
        Dim num As Integer = 0
        Dim newConsoleCard As GMConsoleContainer

        s = Reader.GetAttribute("count")
        num = CInt(s)

        If num = 0 Then Return True

        ' GetAttribute does not move the reader, so this only makes sure the reader is on the
        ' element itself before reading its children.
        Reader.MoveToElement()

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "consolecharacterblock"
                            newConsoleCard = New GMConsoleContainer
                            ' The card's own XMLRead uses up its element, leaving this loop to
                            ' continue with the next sibling.
                            newConsoleCard.XMLRead(Reader)
                            Me.AddCard(newConsoleCard)
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = ClosingBlock Then
                        Exit While
                    End If
            End Select
        End While
        Return True

    End Function
    ''' <summary>
    ''' Fragment conformance lets the gmconsole element be written without a document declaration.
    ''' Disposing the writer at the end of Using flushes everything into the StringBuilder before it
    ''' is turned into a string.
    ''' </summary>
    Public Function ToXML() As String
        Dim xml As New System.Text.StringBuilder(512)
        Dim xmlsettings As New XmlWriterSettings()
        xmlsettings.Indent = True
        xmlsettings.ConformanceLevel = ConformanceLevel.Fragment
        Using writer As XmlWriter = XmlWriter.Create(xml, xmlsettings)
            'start writing our elements
            XMLWrite(writer)
        End Using
        Return xml.ToString
    End Function
#End Region

End Class
