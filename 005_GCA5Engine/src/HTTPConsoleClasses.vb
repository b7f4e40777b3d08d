Option Explicit On
Option Infer Off

''' <summary>
''' A variable class to store adjustments to console totals
''' </summary>
<Serializable()> Public Class GMConsoleAdjustment
    ''' <summary>
    ''' The Fatigue Points plus adjusted
    ''' </summary>
    Public Property FPplus As Integer
    ''' <summary>
    ''' The Hit Points plus adjusted
    ''' </summary>
    Public Property HPplus As Integer
    ''' <summary>
    ''' The Fatigue Points minus adjusted
    ''' </summary>
    Public Property FPminus As Integer
    ''' <summary>
    ''' The Hit Points minus adjusted
    ''' </summary>
    Public Property HPminus As Integer
    ''' <summary>
    ''' The exact date and time this change was applied
    ''' </summary>
    Public Property ChangeApplied As DateTime
        Get
            Return MyChangeApplied
        End Get
        Set(value As DateTime)
            MyChangeApplied = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the date this change was applied
    ''' </summary>
    Private MyChangeApplied As DateTime
    ''' <summary>
    ''' Unique identification for every GMConsoleAdjustment created. Used as a key for multiple collections
    ''' </summary>
    Private MyIDKey As Long
    ''' <summary>
    ''' IDKey is a read-only value that stores a unique number for every GMConsoleAdjustment which is created
    ''' </summary>
    ''' <remarks>It is primarily used to differentiate two or more GMConsoleAdjustment in a collection. You can use IDKey as a key in a collection if necessary.</remarks>
    Public ReadOnly Property IDKey() As Long
        Get
            Return MyIDKey
        End Get
    End Property
    ''' <summary>
    ''' Rather than retrieve the IDKey, return a generalized version of it as a string
    ''' </summary>
    Public ReadOnly Property CollectionKey() As String
        Get
            ' A prefixed string key such as "adj42" for IDKey 42 keeps adjustment keys apart from
            ' column keys, which use "col".
            Return "adj" & CStr(MyIDKey)
        End Get
    End Property
    ''' <summary>
    ''' Create a new GMConsoleAdjustment
    ''' </summary>
    Public Sub New()
        ' Now gives local time, so ChangeApplied and its saved text are in the machine's local
        ' time.
        MyChangeApplied = Now
        MyIDKey = UniqueLong()
    End Sub
    ''' <summary>
    ''' Copy the settings for the Adjustment to Target
    ''' </summary>
    Public Sub CopyTo(Target As GMConsoleAdjustment)
        Target.FPminus = FPminus
        Target.HPminus = HPminus
        Target.FPplus = FPplus
        Target.HPplus = HPplus
        ' IDKey is not copied, so Target keeps its own key and both objects can sit in the same
        ' keyed collection.
        Target.ChangeApplied = MyChangeApplied
    End Sub
    ''' <summary>
    ''' Produce a string displaying all values of the console adjustment
    ''' </summary>
    Public Overrides Function ToString() As String
        'return the string value for the block
        Dim mystring As String
        Dim timestring As String
        Dim fullstring As String

        mystring = AdjustmentString()
        timestring = CStr(Me.TimeString())

        ' The time part follows the adjustment in parentheses, in the form "time on date".
        fullstring = mystring & " (" & timestring & ")"

        Return fullstring
    End Function
    ''' <summary>
    ''' Produce a two line string showing all values of the console adjustment
    ''' </summary>
    Public Function ToTwoLineString() As String
        'return the string value for the block
        Dim mystring As String
        Dim timestring As String
        Dim fullstring As String

        mystring = AdjustmentString()
        timestring = CStr(Me.TimeString())

        ' Only a line feed separates the two lines, not a carriage return and line feed pair.
        fullstring = mystring & vbLf & timestring

        Return fullstring
    End Function
    ''' <summary>
    ''' Produce a string JUST showing the HP and FP changes
    ''' </summary>
    Public Function AdjustmentString() As String
        'display the string of the total only
        'return the string value for the block
        Dim mystring As String
        mystring = ""

        ' The minus fields get no sign prefix, so the sign shown is whatever the stored value
        ' carries; HPplus 2 and FPminus -3 give "+2 HP -3 FP".
        If HPplus <> 0 Then mystring = mystring & " +" & CStr(HPplus) & " HP"
        If HPminus <> 0 Then mystring = mystring & " " & CStr(HPminus) & " HP"
        If FPplus <> 0 Then mystring = mystring & " +" & CStr(FPplus) & " FP"
        If FPminus <> 0 Then mystring = mystring & " " & CStr(FPminus) & " FP"

        ' Each part starts with a space, so only the leading one is trimmed; when all four values
        ' are 0 the result is an empty string.
        mystring = mystring.TrimStart
        Return mystring
    End Function
    ''' <summary>
    ''' Return a TimeString based on ChangeApplied
    ''' </summary>
    Function TimeString()
        'return the  string value for the block
        Return MyChangeApplied.ToShortTimeString & " on " & MyChangeApplied.ToShortDateString
    End Function
    ''' <summary>
    ''' Initialize a GMConsoleAdjustment using a System.Xml.XmlReader
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        ' Return True when the block has been read
        '***Input
        'reader           the XMLTextReader to get data from
        Dim myname As String
        Dim myvalue As String

        myname = ""
        'access nodes within this node
        ' The While loop goes through the entire block until the relevent </item> are found

        While (Reader.Read())
            Select Case Reader.NodeType
                Case System.Xml.XmlNodeType.Element
                    'Item node. Set the Name for retrieval
                    myname = Reader.Name

                Case System.Xml.XmlNodeType.Text
                    'Based on the last item found, enter the value into the proper variable     
                    myvalue = Reader.Value
                    Select Case myname
                        ' DateTime.TryParse writes its result into MyChangeApplied even when
                        ' parsing fails, so an unreadable date leaves DateTime.MinValue rather
                        ' than the time set in the constructor.
                        Case "changeapplied" : DateTime.TryParse(myvalue, MyChangeApplied)
                        Case "fpplus" : FPplus = CInt(myvalue)
                        ' hpplus goes through Val, so text that is not a number gives 0 here,
                        ' while the other three fields use CInt directly and raise an error on
                        ' such text.
                        Case "hpplus" : HPplus = CInt(Val(myvalue))
                        Case "fpminus" : FPminus = CInt(myvalue)
                        Case "hpminus" : HPminus = CInt(myvalue)
                    End Select

                Case System.Xml.XmlNodeType.EndElement
                    ' Leaving at the matching end element places the reader just past this
                    ' adjustment, so the caller can go on reading the next sibling node.
                    If Reader.Name = "consoleadjustment" Then GoTo ConsoleAdjustmentBlockFinished
            End Select
        End While

ConsoleAdjustmentBlockFinished:
        ' True is returned both when the closing element is found and when the reader runs out of
        ' input first.
        Return True
    End Function
    ''' <summary>
    ''' Write out the values of this GMConsoleAdjustment as an individual Node
    ''' </summary>
    ''' <param name="Writer">The System.Xml.XmlWriter to write to</param>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        ' Write the star of the items node

        ' Write out the name and value of each item
        '***Input
        'writer           the XMLTextWriter to write to

        'Write the Root node to the file
        Writer.WriteStartElement("consoleadjustment")

        ' The date is written in the current culture's format, and TryParse on reading uses the
        ' current culture too, so both sides must agree for it to load.
        Writer.WriteElementString("changeapplied", MyChangeApplied.ToString)
        'Write out fpplus and hpplus, fpminus and hpminus
        'In the first two, it is adding the points to the total (opposite of damage taken)
        'In the last two, it is removing points (as if damage was taken)
        Writer.WriteElementString("fpplus", CStr(FPplus))
        Writer.WriteElementString("hpplus", CStr(HPplus))
        Writer.WriteElementString("fpminus", CStr(FPminus))
        Writer.WriteElementString("hpminus", CStr(HPminus))

        Writer.WriteEndElement()
    End Sub
End Class
''' <summary>
''' Create a new GMConsoleColumn object
''' </summary>
<Serializable()> Public Class GMConsoleColumn
    ''' <summary>
    ''' Total collection of blocks in this column
    ''' </summary>
    Private MyBlocks As New Collection
    ''' <summary>
    ''' Stores the readonly collection of blocks in this column
    ''' </summary>
    Public ReadOnly Property Blocks As Collection
        Get
            ' This is the live collection rather than a copy, so changes made through it bypass
            ' the keyed AddBlock.
            Return MyBlocks
        End Get
    End Property
    ''' <summary>
    ''' The name of the column shown on the tabs
    ''' </summary>
    Public Property Name As String
    ''' <summary>
    ''' If the column is visible (shown) or not (hidden)
    ''' </summary>
    Public Property Visible As Boolean = True
    ''' <summary>
    ''' The Minimum Width of the column when being resized
    ''' </summary>
    Public Property MinimumWidth As Integer = 150
    ''' <summary>
    ''' The Control that the Column represents on the Console Form (if not nothing)
    ''' </summary>
    Public Property CurrentControl As System.Windows.Forms.Control
    ''' <summary>
    ''' Unique identification for every GMConsoleColumn created. Used as a key for multiple collections
    ''' </summary>
    Private MyIDKey As Long
    ''' <summary>
    ''' IDKey is a read-only value that stores a unique number for every GMConsoleColumn which is created
    ''' </summary>
    ''' <remarks>It is primarily used to differentiate two or more GMConsoleColumn in a collection. You can use IDKey as a key in a collection if necessary.</remarks>
    Public ReadOnly Property IDKey() As Long
        Get
            Return MyIDKey
        End Get
    End Property
    ''' <summary>
    ''' Rather than retrieve the IDKey, return a generalized version of it as a string
    ''' </summary>
    Public ReadOnly Property CollectionKey() As String
        Get
            Return "col" & CStr(MyIDKey)
        End Get
    End Property
    ''' <summary>
    ''' Create a new GMConsoleColumn
    ''' </summary>
    Public Sub New()
        MyIDKey = UniqueLong()

    End Sub
    ''' <summary>
    ''' Adds a GMConsoleItem into the column's collection
    ''' </summary>
    Public Sub AddBlock(ByVal Block As GMConsoleItem)
        ' A VB Collection raises an error when the key is already present, so the same block
        ' cannot be added twice.
        MyBlocks.Add(Block, Block.CollectionKey)
    End Sub
    ''' <summary>
    ''' Remove a GMConsoleItem from the column's collection
    ''' </summary>
    ''' <param name="Block">The block to remove</param>
    Public Sub RemoveBlock(ByVal Block As GMConsoleItem)
        ' Removing a key that is not in the collection raises an error rather than doing nothing.
        MyBlocks.Remove(Block.CollectionKey)
    End Sub
    ''' <summary>
    ''' Remove all the Blocks within the column
    ''' </summary>
    Public Sub ClearBlocks()
        MyBlocks.Clear()
    End Sub
    ''' <summary>
    ''' Copy the information to Target (Duplicate)
    ''' </summary>
    ''' <param name="Target">The GMConsoleColumn to copy to</param>
    Public Sub CopyTo(ByVal Target As GMConsoleColumn)
        Dim BlockCopy As GMConsoleItem
        Dim Block As GMConsoleItem

        ' CurrentControl is not copied, so Target stays unbound to any form control.
        Target.Name = Name
        Target.Visible = Visible
        Target.MinimumWidth = MinimumWidth

        ' Existing blocks in Target are discarded first, so Target ends up holding exactly the
        ' copies made below.
        Target.ClearBlocks()
        'create duplicates, not just add the blocks to the new collection
        For Each Block In Blocks
            BlockCopy = New GMConsoleItem
            ' Each block is copied into a new GMConsoleItem, so Target never shares block objects
            ' with this column.
            Block.CopyTo(BlockCopy)
            Target.AddBlock(BlockCopy)
        Next
    End Sub
    ''' <summary>
    ''' Initialize a GMConsoleColumn using a System.Xml.XmlReader
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        ' Return True when the column has been read
        '***Input
        'reader           the XMLTextReader to get data from
        Dim thename As String
        Dim thevalue As String

        thename = ""
        'access nodes within this node
        ' The While loop goes through the entire block until the relevent </item> are found

        While (Reader.Read())
            Select Case Reader.NodeType
                Case System.Xml.XmlNodeType.Element
                    Select Case Reader.Name
                        Case "blocks"
                            ' The element name is passed as the closing tag, so XMLReadBlocks
                            ' consumes everything through </blocks> and this loop never sees that
                            ' end element.
                            XMLReadBlocks(Reader.Name.ToLower, Reader)
                        Case Else
                            'Item node. Set the Name for retrieval
                            thename = Reader.Name
                    End Select

                Case System.Xml.XmlNodeType.Text
                    'Based on the last item found, enter the value into the proper variable     
                    thevalue = Reader.Value
                    Select Case thename
                        Case "name"
                            Name = thevalue
                        Case "visible"
                            ' CBool reads back the "True" or "False" that CStr writes for Visible
                            ' in XMLWrite.
                            Visible = CBool(thevalue)
                        Case "minimumwidth"
                            MinimumWidth = CInt(thevalue)
                    End Select

                Case System.Xml.XmlNodeType.EndElement
                    If Reader.Name = "consolecolumn" Then GoTo ConsoleColumnFinished
            End Select
        End While

ConsoleColumnFinished:
        Return True
    End Function
    ''' <summary>
    ''' Read in and create all console blocks
    ''' </summary>
    ''' <param name="ClosingBlock">the final xml block</param>
    Private Function XMLReadBlocks(ByVal ClosingBlock As String, ByVal Reader As System.Xml.XmlReader) As Boolean
        ' Read in the value for each block within blocks as GMConsoleItem type
        '***Input  ClosingBlock the finishing block of XML
        '          Reader    the Reader passing the value

        ' MAKE SURE YOU READ UNTIL THE END BLOCK FOR THE INCOMING NODE

        ' An XMLTextReader will catch the values of inner nodes in order
        ' Therefore, all we have to do is read until the </blocks>
        Dim MyBlock As GMConsoleItem
        Dim xstring As String

        xstring = ""
        Dim count As Integer = 0
        xstring = Reader.GetAttribute("count")
        count = CInt(Val(xstring))
        ' With a missing or zero count attribute nothing inside blocks is read here, and the outer
        ' loop walks those nodes instead; XMLWrite only writes blocks when Count is above 0.
        If count = 0 Then Return True

        ' This puts the reader back on the blocks element itself, so Read continues with its
        ' children.
        Reader.MoveToElement()

        While (Reader.Read())
            Select Case Reader.NodeType
                Case System.Xml.XmlNodeType.Element
                    If Reader.Name = "consolesingleblock" Then
                        MyBlock = New GMConsoleItem
                        MyBlock.XMLRead(Reader)
                        AddBlock(MyBlock)
                    End If
                Case System.Xml.XmlNodeType.EndElement
                    If Reader.Name = ClosingBlock Then GoTo XMLReadBlocksFinished
            End Select
        End While

XMLReadBlocksFinished:
        Return True
    End Function
    ''' <summary>
    ''' Writes the Column out as XML
    ''' </summary>
    ''' <param name="Writer">The output file</param>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        ' Write the star of the items node

        ' Write out the name and value of each item
        '***Input
        'writer           the XMLTextWriter to write to

        'Write the Root node to the file
        Writer.WriteStartElement("consolecolumn")

        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("visible", CStr(Visible))
        Writer.WriteElementString("minimumwidth", CStr(MinimumWidth))

        'write all blocks as individual nodes
        If Blocks.Count > 0 Then
            Writer.WriteStartElement("blocks")
            Writer.WriteAttributeString("count", CStr(Blocks.Count))
            Dim CBlock As GMConsoleItem
            For Each CBlock In Blocks
                CBlock.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If

        'Close the Root node
        Writer.WriteEndElement()
    End Sub
End Class
