' Keeps the game-master console settings for one character: colours, layout flags, an ordered set
' of columns, HP/FP adjustments and a capped roll history. The container writes all of this to XML
' and reads it back. The current HP and FP are rebuilt from the character's Hit Points and Fatigue
' Points traits plus the sum of all adjustments, whenever the character is set or the adjustments
' change through the public methods. SaveDataIntoCharacter stores the container's XML as Base64 in
' the character's "partyconsole" tag, and ReadDataFromCharacter loads it back and then recomputes
' HP and FP; a container marked as a duplicate skips both. GMConsoleItem describes a single block
' with an optional trait list, and it copies and serializes itself in the same way.
Imports System.Drawing
Imports System.Xml
Imports System.Windows.Forms

<Serializable()> _
Public Class GMConsoleContainer
    ''' <summary>
    ''' Upper limit of the roll history that ApplyRoll enforces by dropping the oldest rolls.
    ''' </summary>
    Private MaximumNumberOfRollsInHistory As Integer = 200
    Public Property HeaderForeColor As Color = Color.White
    Public Property HeaderBackColor As Color = Color.Black
    Public Property BoxColor As Color = Color.Black
    Public Property ColumnBorders As Boolean = False
    Public Property BlockBorderWidth As Integer = 3
    ''' <summary>
    ''' Recomputed by SetCurrentValues, so a value set from outside lasts only until the next
    ''' recompute.
    ''' </summary>
    Public Property CurrentHP As Integer = 0
    Public Property CurrentFP As Integer = 0
    Public Property ShowNewHistoryAtTop As Boolean = False
    Public Property Title As String = ""
    Public Property ShowHorizontalAttributesBlock As Boolean = False
    Public Property ShowHorizontalAttributesBlockAtBottom As Boolean = False
    Public Property ShowAttackModesBlock As Boolean = False
    Public Property ShowAttackModesBlockAtBottom As Boolean = True
    ''' <summary>
    ''' When true, SaveDataIntoCharacter and ReadDataFromCharacter return at once, so this container
    ''' never writes into or reads from the character's tag.
    ''' </summary>
    Public Property IsDuplicate As Boolean = False
    Private MyChar As GCACharacter
    Private MyCharIdentifier As String = ""
    ''' <summary>
    ''' Setting the character also fills an empty title from the character's full name and
    ''' recomputes current HP and FP, so the stored values always follow the newest character.
    ''' </summary>
    Property Character As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            ' A title that was already set or loaded is kept. Only an empty title is filled from
            ' the character, when one is given.
            If Me.Title = "" AndAlso MyChar IsNot Nothing Then
                Me.Title = MyChar.FullName
            End If
            SetCurrentValues()
        End Set
    End Property
    ''' <summary>
    ''' With a character attached, the identifier is the character's file name passed through
    ''' ReturnFileNameWithShorterPath for the character file type, and the stored value is ignored.
    ''' The setter keeps a value only while no character is attached.
    ''' </summary>
    Property CharIdentifier As String
        Get
            If MyChar Is Nothing Then

                Return MyCharIdentifier
            Else
                Dim FileName As String = MyChar.FileName
                FileName = ReturnFileNameWithShorterPath(DFTypes.fCharacter, FileName)
                Return FileName
            End If

            'character name identifier (if available)
        End Get
        Set(ByVal value As String)
            If MyChar Is Nothing Then
                MyCharIdentifier = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' VB Collection keyed by each column's CollectionKey, 1-based; its order is the order columns
    ''' are copied, written and shifted.
    ''' </summary>
    ReadOnly Property Columns As Collection
        Get
            Return MyColumns
        End Get
    End Property
    Private MyColumns As New Collection
    ReadOnly Property Adjustments As Collection
        Get
            Return MyAdjustments
        End Get
    End Property
    Private MyAdjustments As New Collection
    ReadOnly Property Rolls As Collection
        Get
            Return MyRolls
        End Get
    End Property
    Private MyRolls As New Collection
    Property CurrentControl As Control

    ''' <summary>
    ''' Taken from UniqueLong when the object is built and never copied by CopyTo, so a copy keeps
    ''' its own key.
    ''' </summary>
    Private MyIDKey As Long = UniqueLong()
    ReadOnly Property IDKey As Long
        Get
            Return MyIDKey
        End Get

    End Property
    ReadOnly Property CollectionKey As String
        Get

            Return "gmc" & MyIDKey
        End Get
    End Property
    ''' <summary>
    ''' Collection.Add throws when the key already exists, so the same column cannot be added twice.
    ''' </summary>
    Public Sub AddColumn(ByVal Column As GMConsoleColumn)
        MyColumns.Add(Column, Column.CollectionKey)
    End Sub
    Public Sub RemoveColumn(ByVal Column As GMConsoleColumn)
        MyColumns.Remove(Column.CollectionKey)
    End Sub
    Public Sub ClearColumns()
        MyColumns.Clear()
    End Sub
    ''' <summary>
    ''' Searches from the front, takes the column out and reinserts it before its old neighbour.
    ''' Example: with A,B,C, shifting C finds it at 3, removes it to give A,B, then inserts it
    ''' before index 2, giving A,C,B. The first column stays where it is.
    ''' </summary>
    Public Sub ShiftColumnLeft(ByVal Column As GMConsoleColumn)
        Dim MyColumn As GMConsoleColumn
        Dim Count As Integer = 0
        For Count = 1 To MyColumns.Count
            MyColumn = MyColumns(Count)
            If MyColumn.CollectionKey = Column.CollectionKey Then
                ' Already first, so there is nothing to swap with.
                If Count = 1 Then Exit Sub
                MyColumns.Remove(Count)
                MyColumns.Add(Column, Column.CollectionKey, Count - 1)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Searches from the back; after the removal, the element at index Count is the former right
    ''' neighbour, so adding after it moves the column one place right. Example: with A,B,C,
    ''' shifting A removes it to give B,C, then adds it after index 1, giving B,A,C.
    ''' </summary>
    Public Sub ShiftColumnRight(ByVal Column As GMConsoleColumn)
        Dim MyColumn As GMConsoleColumn
        Dim Count As Integer = 0
        For Count = MyColumns.Count To 1 Step -1
            MyColumn = MyColumns(Count)
            If MyColumn.CollectionKey = Column.CollectionKey Then
                ' Already last, so the column stays where it is.
                If Count = MyColumns.Count Then Exit Sub
                MyColumns.Remove(Count)
                MyColumns.Add(Column, Column.CollectionKey, , Count)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores the adjustment under its key and recomputes HP and FP, so the new adjustment counts
    ''' at once.
    ''' </summary>
    Public Sub ApplyAdjustment(ByVal Adjustment As GMConsoleAdjustment)
        MyAdjustments.Add(Adjustment, Adjustment.CollectionKey)
        SetCurrentValues()
    End Sub
    Public Sub ResetAdjustments()
        MyAdjustments.Clear()
        SetCurrentValues()
    End Sub
    ''' <summary>
    ''' Unknown adjustments are ignored instead of throwing, and HP and FP are recomputed only when
    ''' something was actually removed.
    ''' </summary>
    Public Sub RemoveAdjustment(ByVal Adjustment As GMConsoleAdjustment)
        If MyAdjustments.Contains(Adjustment.CollectionKey) Then
            MyAdjustments.Remove(Adjustment.CollectionKey)
            SetCurrentValues()
        End If
    End Sub
    ''' <summary>
    ''' New rolls go to the end, so index 1 is always the oldest. Example: with 200 rolls stored,
    ''' adding one more makes 201, and the loop removes the first roll to get back to 200.
    ''' </summary>
    Public Sub ApplyRoll(ByVal Roll As GMConsoleRoll)
        MyRolls.Add(Roll, Roll.CollectionKey)
        If MyRolls.Count > MaximumNumberOfRollsInHistory Then
            Do While MyRolls.Count > MaximumNumberOfRollsInHistory
                MyRolls.Remove(1)
            Loop
        End If
    End Sub
    Public Sub ResetRolls()
        MyRolls.Clear()
    End Sub
    Public Sub RemoveRoll(ByVal Roll As GMConsoleRoll)
        If MyRolls.Contains(Roll.CollectionKey) Then
            MyRolls.Remove(Roll.CollectionKey)
        End If
    End Sub
    ''' <summary>
    ''' With no character this returns without touching CurrentHP or CurrentFP. Otherwise each value
    ''' starts from its trait's score, or 0 if the trait is missing, and every adjustment's plus and
    ''' minus fields are added as they stand. Example: a score of 12 with adjustments (HPplus 2,
    ''' HPminus 0) and (HPplus 0, HPminus -3) gives 11.
    ''' </summary>
    Public Sub SetCurrentValues()
        If MyChar Is Nothing Then Exit Sub
        Dim MyTrait As GCATrait
        Dim MyAdjustment As GMConsoleAdjustment
        MyTrait = MyChar.ItemByNameAndExt("Hit Points", 1, 0)
        If MyTrait Is Nothing Then
            CurrentHP = 0
        Else
            CurrentHP = MyTrait.Score
        End If
        MyTrait = MyChar.ItemByNameAndExt("Fatigue Points", 1, 0)
        If MyTrait Is Nothing Then
            CurrentFP = 0
        Else
            CurrentFP = MyTrait.Score
        End If

        ' Adjustments add on top of each other in any order, because each one only adds to the
        ' running totals.
        For Each MyAdjustment In MyAdjustments

            CurrentHP += MyAdjustment.HPplus + MyAdjustment.HPminus
            CurrentFP += MyAdjustment.FPplus + MyAdjustment.FPminus
        Next

    End Sub
    ''' <summary>
    ''' Makes a deep copy into Target: each column, adjustment and roll is copied into a new
    ''' instance, so the two containers share no list entries. They do share the same character
    ''' object. Target's ID key is left as it is.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As GMConsoleContainer)
        Dim MyAdjustment As GMConsoleAdjustment
        Dim MyNewAdjustment As GMConsoleAdjustment
        Dim MyColumn As GMConsoleColumn
        Dim MyNewColumn As GMConsoleColumn

        Dim MyNewRoll As GMConsoleRoll
        Dim MyRoll As GMConsoleRoll

        ' Set first, so that each ApplyAdjustment below recomputes HP and FP against this
        ' character. The setter may fill the title, but the next line then copies the source title
        ' as it is, even an empty one.
        Target.Character = MyChar
        Target.Title = Title

        Target.IsDuplicate = IsDuplicate
        Target.ShowHorizontalAttributesBlock = ShowHorizontalAttributesBlock
        Target.ShowHorizontalAttributesBlockAtBottom = ShowHorizontalAttributesBlockAtBottom
        Target.ShowAttackModesBlock = ShowAttackModesBlock
        Target.ShowAttackModesBlockAtBottom = ShowAttackModesBlockAtBottom
        Target.HeaderBackColor = HeaderBackColor
        Target.HeaderForeColor = HeaderForeColor
        Target.BoxColor = BoxColor
        Target.ColumnBorders = ColumnBorders
        Target.BlockBorderWidth = BlockBorderWidth
        Target.ShowNewHistoryAtTop = ShowNewHistoryAtTop
        ' Target's lists are emptied first, so the copy replaces what Target held instead of
        ' merging with it.
        Target.ClearColumns()
        For Each MyColumn In MyColumns
            MyNewColumn = New GMConsoleColumn
            MyColumn.CopyTo(MyNewColumn)
            Target.AddColumn(MyNewColumn)
        Next
        Target.ResetAdjustments()
        For Each MyAdjustment In MyAdjustments
            MyNewAdjustment = New GMConsoleAdjustment
            MyAdjustment.CopyTo(MyNewAdjustment)
            Target.ApplyAdjustment(MyNewAdjustment)
        Next
        Target.ResetRolls()
        For Each MyRoll In MyRolls
            MyNewRoll = New GMConsoleRoll
            MyRoll.CopyTo(MyNewRoll)
            ' Going through ApplyRoll keeps the history cap on the copy.
            Target.ApplyRoll(MyNewRoll)
        Next
    End Sub
    ''' <summary>
    ''' Reads until the end tag of consolecharacterblock and returns True each time. The name of any
    ''' other element is remembered, so the text node that follows is given to the property of that
    ''' name. Names are compared case-sensitively against the lowercase names XMLWrite produces.
    ''' CBool or CInt throw on text they cannot convert.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim ElementName As String = ""
        Dim TextAtElement As String

        Do While Reader.Read

            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "columns"
                            ' Each list helper reads up to its own end tag, using the lowercased
                            ' element name as the closing name, so this loop goes on after the
                            ' list.
                            XMLReadColumns(Reader.Name.ToLower, Reader)
                        Case "adjustments"
                            XMLReadAdjustments(Reader.Name.ToLower, Reader)

                        Case "rolls"
                            XMLReadRolls(Reader.Name.ToLower, Reader)
                        Case Else
                            ElementName = Reader.Name


                    End Select

                Case XmlNodeType.Text
                    TextAtElement = Reader.Value
                    Select Case ElementName
                        Case "title"
                            Title = TextAtElement
                        Case "charidentifier"
                            ' Only kept when no character is attached, because of the property
                            ' setter.
                            CharIdentifier = TextAtElement
                        Case "isduplicate"
                            IsDuplicate = CBool(TextAtElement)
                        Case "showhorizontalattributesblock"
                            ShowHorizontalAttributesBlock = CBool(TextAtElement)
                        Case "showhorizontalattributesblockatbottom"
                            ShowHorizontalAttributesBlockAtBottom = CBool(TextAtElement)
                        Case "showattackmodesblock"
                            ShowAttackModesBlock = CBool(TextAtElement)
                        Case "showattackmodesblockatbottom"
                            ShowAttackModesBlockAtBottom = CBool(TextAtElement)
                        Case "headerforecolor"
                            ' Colours are stored as the signed ARGB integer that XMLWrite takes
                            ' from ToArgb, so they read back exactly.
                            HeaderForeColor = Color.FromArgb(CInt(TextAtElement))
                        Case "headerbackcolor"
                            HeaderBackColor = Color.FromArgb(CInt(TextAtElement))
                        Case "boxcolor"
                            BoxColor = Color.FromArgb(CInt(TextAtElement))
                        Case "columnborders"
                            ColumnBorders = CBool(TextAtElement)
                        Case "blockborderwidth"
                            BlockBorderWidth = CInt(TextAtElement)
                        Case "shownewhistoryattop"
                            ShowNewHistoryAtTop = CBool(TextAtElement)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement

                    Select Case Reader.Name
                        Case "consolecharacterblock"
                            Exit Do
                        Case Else
                    End Select
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' The count attribute only decides whether any children are read: zero returns at once.
    ''' Otherwise the number of columns comes from the consolecolumn children found before the
    ''' closing tag. Loaded columns are added to those already present.
    ''' </summary>
    Private Function XMLReadColumns(ByVal ClosingBlock As String, ByVal Reader As XmlReader) As Boolean
        Dim MyString As String = ""
        Dim NumberOfItems As Integer = 0
        Dim MyColumn As GMConsoleColumn

        MyString = Reader.GetAttribute("count")
        NumberOfItems = Val(MyString)
        If NumberOfItems = 0 Then
            Return True
        End If

        ' Puts the reader back on the element itself before reading onward.
        Reader.MoveToElement()

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "consolecolumn"
                            MyColumn = New GMConsoleColumn
                            ' The column's XMLRead reads its own element, so this loop goes on
                            ' from the next node.
                            MyColumn.XMLRead(Reader)
                            Me.AddColumn(MyColumn)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement

                    Select Case Reader.Name
                        Case ClosingBlock
                            Exit Do
                        Case Else
                    End Select
                Case Else
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Works like XMLReadColumns, but adds each adjustment straight to the collection without
    ''' recomputing. ReadDataFromCharacter calls SetCurrentValues once the whole block has been
    ''' read.
    ''' </summary>
    Private Function XMLReadAdjustments(ByVal ClosingBlock As String, ByVal Reader As XmlReader) As Boolean
        Dim MyString As String = ""
        Dim NumberOfItems As Integer = 0
        Dim MyAdjustment As GMConsoleAdjustment

        MyString = Reader.GetAttribute("count")
        NumberOfItems = Val(MyString)
        If NumberOfItems = 0 Then
            Return True
        End If

        Reader.MoveToElement()

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "consoleadjustment"
                            MyAdjustment = New GMConsoleAdjustment
                            MyAdjustment.XMLRead(Reader)
                            MyAdjustments.Add(MyAdjustment, MyAdjustment.CollectionKey)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement

                    Select Case Reader.Name
                        Case ClosingBlock
                            Exit Do
                        Case Else
                    End Select
                Case Else
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Works like XMLReadColumns; rolls are added straight to the collection, so the cap in
    ''' ApplyRoll is not checked while loading.
    ''' </summary>
    Private Function XMLReadRolls(ByVal ClosingBlock As String, ByVal Reader As XmlReader) As Boolean
        Dim MyString As String = ""
        Dim NumberOfItems As Integer = 0
        Dim MyRoll As GMConsoleRoll

        MyString = Reader.GetAttribute("count")
        NumberOfItems = Val(MyString)
        If NumberOfItems = 0 Then
            Return True
        End If

        Reader.MoveToElement()

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "consoleroll"
                            MyRoll = New GMConsoleRoll
                            MyRoll.XMLRead(Reader)
                            MyRolls.Add(MyRoll, MyRoll.CollectionKey)
                        Case Else
                    End Select

                Case XmlNodeType.EndElement

                    Select Case Reader.Name
                        Case ClosingBlock
                            Exit Do
                        Case Else
                    End Select
                Case Else
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Writes one consolecharacterblock element whose lowercase child names match what XMLRead
    ''' expects. Booleans and integers are turned into strings when passed to WriteElementString,
    ''' and booleans come out as "True" or "False", which CBool reads back. Current HP and FP are
    ''' not written, because they are recomputed after loading.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Dim MyAdjustment As GMConsoleAdjustment
        Dim MyColumn As GMConsoleColumn
        Dim MyRoll As GMConsoleRoll
        Writer.WriteStartElement("consolecharacterblock")
        Writer.WriteElementString("title", Title)
        Writer.WriteElementString("charidentifier", CharIdentifier)
        Writer.WriteElementString("isduplicate", IsDuplicate)
        Writer.WriteElementString("showhorizontalattributesblock", ShowHorizontalAttributesBlock)
        Writer.WriteElementString("showhorizontalattributesblockatbottom", ShowHorizontalAttributesBlockAtBottom)
        Writer.WriteElementString("showattackmodesblock", ShowAttackModesBlock)
        Writer.WriteElementString("showattackmodesblockatbottom", ShowAttackModesBlockAtBottom)
        Writer.WriteElementString("headerforecolor", HeaderForeColor.ToArgb)
        Writer.WriteElementString("headerbackcolor", HeaderBackColor.ToArgb)
        Writer.WriteElementString("boxcolor", BoxColor.ToArgb)
        Writer.WriteElementString("columnborders", ColumnBorders)
        Writer.WriteElementString("blockborderwidth", BlockBorderWidth)
        Writer.WriteElementString("shownewhistoryattop", ShowNewHistoryAtTop)
        ' Each list is written only when it has entries, with a count attribute. On reading, a
        ' missing list simply leaves that collection as it was.
        If Me.Columns.Count > 0 Then
            Writer.WriteStartElement("columns")
            Writer.WriteAttributeString("count", Columns.Count)
            For Each MyColumn In Columns

                MyColumn.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If

        If MyAdjustments.Count > 0 Then
            Writer.WriteStartElement("adjustments")
            Writer.WriteAttributeString("count", MyAdjustments.Count)
            For Each MyAdjustment In MyAdjustments

                MyAdjustment.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If


        If MyRolls.Count > 0 Then
            Writer.WriteStartElement("rolls")
            Writer.WriteAttributeString("count", MyRolls.Count)
            For Each MyRoll In MyRolls

                MyRoll.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If

        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Needs a character attached, because the result is stored in that character's "partyconsole"
    ''' tag as Base64 text. Fragment conformance lets the writer output the bare block without
    ''' needing a full XML document.
    ''' </summary>
    Public Sub SaveDataIntoCharacter()
        If IsDuplicate Then Exit Sub
        Dim sb As New System.Text.StringBuilder(512)
        Dim xmlw As Xml.XmlWriter
        Dim xws As New XmlWriterSettings
        xws.Indent = True
        xws.ConformanceLevel = ConformanceLevel.Fragment

        xmlw = XmlWriter.Create(sb, xws)
        Me.XMLWrite(xmlw)
        ' Closing the writer flushes its buffer into the StringBuilder; reading the builder before
        ' that could give incomplete XML.
        xmlw.Close()
        Me.MyChar.TagItem("partyconsole") = modHelperFunctions.StringToBase64(sb.ToString)
    End Sub
    ''' <summary>
    ''' Reverses SaveDataIntoCharacter. If the decoded tag text is empty, nothing was saved and
    ''' nothing changes. Loaded columns, adjustments and rolls are added to those already in the
    ''' container, since nothing is cleared first.
    ''' </summary>
    Public Sub ReadDataFromCharacter()
        If IsDuplicate Then Exit Sub
        Dim readstring As String = MyChar.TagItem("partyconsole")
        readstring = modHelperFunctions.Base64ToString(readstring)
        If readstring = "" Then Exit Sub
        Dim xmlr As Xml.XmlReader
        Dim xrs As XmlReaderSettings

        xrs = New XmlReaderSettings()
        ' Fragment conformance matches the way the block was written, as a fragment with no
        ' document declaration.
        xrs.ConformanceLevel = ConformanceLevel.Fragment
        xrs.ValidationFlags = Schema.XmlSchemaValidationFlags.None
        xrs.ValidationType = ValidationType.Schema
        Dim MnStrR As New IO.StringReader(readstring)
        'Create the XmlReader object.
        xmlr = xmlR.Create(MnStrR, xrs)
        Me.XMLRead(xmlr)
        xmlr.Close()
        ' The adjustments were added straight to the collection while reading, so HP and FP are
        ' recomputed here.
        SetCurrentValues()
    End Sub

End Class

''' <summary>
''' Describes one block in the console layout: its type, extra trailing space, minimum height and an
''' optional trait list. It has its own key for use in collections.
''' </summary>
<Serializable()> _
Public Class GMConsoleItem
    Public Property BlockType As ConsoleBlockType = ConsoleBlockType.Attributes
    Public Property AdditionalTrailingSpace As Integer = 0
    Public Property MinimumHeight As Integer = 0


    Public Property TraitListBlock As GMConsoleItemTraitList

    Property CurrentControl As Control

    ReadOnly Property IDKey As Long
        Get
            Return MyIDKey
        End Get

    End Property

    ''' <summary>
    ''' Taken from UniqueLong when the object is built; CollectionKey puts "block" in front of it.
    ''' CopyTo does not copy it, so each copy keeps a distinct key.
    ''' </summary>
    Private MyIDKey As Long = UniqueLong()


    ReadOnly Property CollectionKey As String
        Get

            Return "block" & MyIDKey
        End Get
    End Property

    Public Sub New()

    End Sub
    ''' <summary>
    ''' The trait list is copied into a new instance, so later changes to the copy's list do not
    ''' reach the source. A missing list stays missing on Target.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As GMConsoleItem)
        Target.BlockType = BlockType
        Target.AdditionalTrailingSpace = AdditionalTrailingSpace
        Target.MinimumHeight = MinimumHeight

        If TraitListBlock Is Nothing Then
            Target.TraitListBlock = Nothing
        Else
            Target.TraitListBlock = New GMConsoleItemTraitList
            TraitListBlock.CopyTo(Target.TraitListBlock)
        End If
    End Sub
    ''' <summary>
    ''' Reads until the end tag of consolesingleblock and returns True each time. A traitlistblock
    ''' element is handed to a new trait list, which goes on reading from that start tag. Text is
    ''' assigned by the last remembered element name, and CInt throws on text that is not numeric.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim ElementName As String = ""
        Dim TextAtElement As String
        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "traitlistblock"
                            TraitListBlock = New GMConsoleItemTraitList
                            TraitListBlock.XMLRead(Reader)
                        Case Else
                            ElementName = Reader.Name
                    End Select

                Case XmlNodeType.Text
                    TextAtElement = Reader.Value
                    Select Case ElementName
                        Case "blocktype"
                            ' The block type is stored as its integer value and cast back to the
                            ' enum here.
                            BlockType = CType(CInt(TextAtElement), ConsoleBlockType)
                        Case "additionaltrailingspace"
                            AdditionalTrailingSpace = CInt(TextAtElement)
                        Case "minimumheight"
                            MinimumHeight = CInt(TextAtElement)

                        Case Else
                    End Select

                Case XmlNodeType.EndElement

                    Select Case Reader.Name
                        Case "consolesingleblock"
                            Exit Do

                        Case Else
                    End Select
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Writes the numeric block type and the sizes, then wraps the trait list's output in a
    ''' traitlistblock element; XMLRead recognises that element when it reads the block back.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("consolesingleblock")
        Writer.WriteElementString("blocktype", CType(BlockType, Integer))
        Writer.WriteElementString("additionaltrailingspace", AdditionalTrailingSpace)
        Writer.WriteElementString("minimumheight", MinimumHeight)

        If TraitListBlock IsNot Nothing Then
            Writer.WriteStartElement("traitlistblock")
            TraitListBlock.XMLWrite(Writer)
            Writer.WriteEndElement()
        End If

        Writer.WriteEndElement()
    End Sub
End Class
