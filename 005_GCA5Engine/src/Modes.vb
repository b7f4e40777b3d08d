''' <summary>
''' Holds one attack mode as a name, a dictionary of lowercase tags and a list of item notes, and
''' serves them through the string indexer TagItem. The indexer routes a few special tags to the
''' name, the notes or computed display text, and solves tags whose names end in "$" or "#" when
''' they are read. XMLWrite and XMLRead store the tags as child elements of an "attackmode" element,
''' turning the "$" and "#" suffixes into ".str" and ".num" and back. GetMiniModes splits
''' comma-separated minimode and char tags into separate child modes, and DamageDisplayText joins
''' their damage text. ModeBuilder merges the tag lists of several modes into one list whose values
''' are separated by pipes, one slot per mode.
''' </summary>
<Serializable()> _
Public Class Mode
    Implements ITaggedObject


#Region " Variables / Constructors "
    ''' <summary>
    ''' When True, DamageDisplayText builds its text from the modes returned by GetMiniModes instead
    ''' of from this mode's own char tags; CopyTo passes the flag on to the target.
    ''' </summary>
    Public Property HasMiniModes As Boolean = False

    ''' <summary>
    ''' The owner is handed to the ModeManager built in GetMiniModes, and CopyTo gives the same
    ''' owner to the target.
    ''' </summary>
    Private MyOwner As Object

    ''' <summary>
    ''' Keys are stored lowercased by the TagItem setter, so lookups must use lowercase names; a key
    ''' ending in "$" or "#" holds a text or number expression that is solved on each read.
    ''' </summary>
    Private Tags As System.Collections.Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' Notes are read 1-based throughout (Item(1) is the first note).
    ''' </summary>
    Private ItemNotes As StringCollection

    Private pName As String = "" 'mode name
    'MyOwer --> This mode attacktype
    Private pIDKey As Long = 0

    Private pCollectionKey As String = ""       'used by default collections, for SortedList use Index, index must then be updated

    ''' <summary>
    ''' Each instance gets a fresh temporary ID from NewTempKey, and its collection key is "mode_"
    ''' followed by that ID.
    ''' </summary>
    Public Sub New(ByVal Owner As Object)
        MyOwner = Owner
        Tags = New System.Collections.Generic.Dictionary(Of String, String)
        ItemNotes = New StringCollection
        pIDKey = NewTempKey()
        pCollectionKey = "mode_" & CStr(pIDKey)
    End Sub

    Public Sub New()
        MyOwner = Nothing
        Tags = New System.Collections.Generic.Dictionary(Of String, String)
        ItemNotes = New StringCollection
        pIDKey = NewTempKey()
        pCollectionKey = "mode_" & CStr(pIDKey)
    End Sub
#End Region

#Region " Properties "

    ''' <summary>
    ''' Used as a position by callers; GetMiniModes stamps this value on every mode it builds, and
    ''' Clear resets it to 0.
    ''' </summary>
    Public Property Index As Integer = 0


    ''' <summary>
    ''' Name of the Mode (("name") tag) and this type is a Mode
    ''' </summary>
    ''' 
    Public Property Name() As String
        'optional name tag (Name tag is normally an Item tag, type does not use names)
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Same storage as Name: a value set through either one is read back through the other,
    ''' trimmed.
    ''' </summary>
    Public Property n() As String
        'optional name tag (Name tag is normally an Item tag, type does not use names)
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value.Trim
        End Set
    End Property


    'default collection key (very temp) example: "type_2512687"
    Public ReadOnly Property CollectionKey() As String
        Get
            Return pCollectionKey
        End Get
    End Property

    ''' <summary>
    ''' Mode Owner, if any
    ''' </summary>
    Public Property Owner As Object
        Get
            Return MyOwner
        End Get
        Set(ByVal value As Object)
            MyOwner = value
        End Set
    End Property

#End Region

#Region " Generic Tag Functions "
    ''' <summary>
    '''  Get/Set Tags values (by tag, value)
    ''' </summary>
    ''' <param name="Tag"></param>
    ''' <param name="value"></param>

    Default Public Property TagItem(ByVal Tag As String) As String Implements ITaggedObject.TagItem
        Get
            Dim Result As String
            ' The tag is lowercased and trimmed, so " Name " and "name" both reach the name.
            Dim RequestedTag As String = Tag.ToLower.Trim

            Select Case RequestedTag
                Case "name", "mode"
                    Result = Name
                Case "itemnotes"
                    Result = CreateTagTextFromItemNotes()
                Case "usescount"
                    ' "usescount" is an alias: it reads the "uses_sections" tag, and the setter
                    ' writes to the same key.
                    Result = Me.TagItem("uses_sections")
                Case "damagedisplaytext"
                    ' Computed each time from the char damage tags; no stored tag is consulted for
                    ' this name.
                    Result = Me.DamageDisplayText
                Case Else
                    Dim rv As String
                    If Tags.ContainsKey(RequestedTag) Then
                        rv = Tags.Item(RequestedTag)
                        If RequestedTag.EndsWith("$") Then
                            ' A "$" tag holds text to be solved against this mode, so the stored
                            ' expression is returned in solved form, not as written.
                            rv = TextFunctionSolver(rv, Me)
                        ElseIf RequestedTag.EndsWith("#") Then
                            ' A "#" tag is solved as a number and shortened for display; for
                            ' example a stored "2+3" would be returned in solved form, not as
                            ' "2+3".
                            rv = OutNumberShorter(Solver(rv, Me))
                        End If
                        Return rv
                    Else
                        ' Unknown tags return an empty string rather than failing, so callers test
                        ' for "" to mean "not set".
                        Return ""
                    End If
            End Select
            Return Result
        End Get
        Set(ByVal value As String)
            ' Nothing is taken as an empty string, so setting a tag to Nothing stores "" instead
            ' of removing it.
            If value Is Nothing Then value = ""
            Dim cleanValue As String = value.Trim
            Dim RequestedTag As String = Tag.ToLower

            Select Case RequestedTag
                Case "name", "mode"
                    Name = cleanValue
                    Exit Property
                Case "itemnotes"
                    ' The whole brace-wrapped list replaces the notes; it does not add to them.
                    CreateItemNotesFromTag(cleanValue)
                    Exit Property
                Case "usescount"
                    RequestedTag = "uses_sections"
                Case Else
            End Select
            ' Setting an existing tag overwrites it, so each key holds one value.
            If Tags.ContainsKey(RequestedTag) Then
                Tags.Item(RequestedTag) = cleanValue
            Else
                Tags.Add(RequestedTag, cleanValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a Text  with all tags in this type
    ''' </summary>
    ''' <value></value>
    ''' <returns>Text: ",nametag(name),damagetag(allinfo)"</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TagList() As String
        Get
            ' Produces ",mode(name),key(value),..." with "mode" first and item notes last; values
            ' are not escaped, so a value containing parentheses is written as it is.
            Dim tmpSB As New System.Text.StringBuilder(512)
            tmpSB.Append(",mode(" + Me.Name + ")")

            Dim MyTag As KeyValuePair(Of String, String)
            For Each MyTag In Tags
                tmpSB.Append("," + MyTag.Key + "(" + MyTag.Value + ")")
            Next
            If ItemNotes.Count > 0 Then tmpSB.Append(",itemnotes(" + CreateTagTextFromItemNotes() + ")")
            Return tmpSB.ToString
        End Get
    End Property

    ''' <summary>
    ''' Returns All tags in this type
    ''' </summary>
    ''' <value></value>
    ''' <returns>Dictionary of tags</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TagDictionary() As Dictionary(Of String, String)
        Get
            ' A new dictionary is returned, so callers can change it without touching this mode;
            ' the name is not included.
            Dim rv As New Dictionary(Of String, String)
            Dim aTag As KeyValuePair(Of String, String)
            For Each aTag In Tags
                rv.Add(aTag.Key, aTag.Value)
            Next
            If ItemNotes.Count > 0 Then rv.Add("itemnotes", CreateTagTextFromItemNotes())
            Return rv
        End Get
    End Property

    ''' <summary>
    ''' Like TagDictionary, but it also carries the name under the key "mode".
    ''' </summary>
    Public ReadOnly Property TagDictionaryExpanded() As Dictionary(Of String, String) Implements ITaggedObject.TagDictionaryExpanded
        Get
            Dim rv As New Dictionary(Of String, String)
            Dim aTag As KeyValuePair(Of String, String)
            rv.Add("mode", Name)
            For Each aTag In Tags
                rv.Add(aTag.Key, aTag.Value)
            Next
            If ItemNotes.Count > 0 Then rv.Add("itemnotes", CreateTagTextFromItemNotes())
            Return rv
        End Get
    End Property

    'Copy Tags to another type
    Public Sub CopyTo(ByVal Target As Mode)

        ' Name, owner, the mini-mode flag, all tags and all notes are copied; Index and the
        ' collection key stay those of the target.
        Target.Name = Name
        Target.Owner = Owner
        Target.HasMiniModes = HasMiniModes

        'copy Tags Collection
        Dim MyTag As KeyValuePair(Of String, String)
        ' The target's tags are cleared first, so tags it had that this mode lacks do not survive
        ' the copy.
        Target.Tags.Clear()
        For Each MyTag In Tags
            Target.Tags.Add(MyTag.Key, MyTag.Value)
        Next

        Dim note As String
        Target.ItemNotes.Clear()
        For Each note In ItemNotes
            Target.ItemNotes.Add(note, "")
        Next
    End Sub


#End Region

#Region " Clear "

    'clears all tags / notes from the type
    Public Sub Clear()
        ' Only tags, notes and Index are reset; Name, Owner and HasMiniModes keep their values.
        Tags = New System.Collections.Generic.Dictionary(Of String, String)
        ItemNotes = New StringCollection
        Index = 0
        Return
    End Sub

#End Region

#Region " ItemNotes Functions "

    ''' <summary>
    ''' Parses a comma list such as "{first},{second}" into notes; an empty or blank value leaves
    ''' the notes empty.
    ''' </summary>
    Private Sub CreateItemNotesFromTag(ByVal ItemNotesTagData As String)
        ItemNotes = New StringCollection

        If ItemNotesTagData.Trim = "" Then Exit Sub

        Dim Text() As String = New String(0) {}
        Text = ParseArray(ItemNotesTagData, ",", ParserMatch.BracesParensQuotes)
        Dim levelCounter As Integer
        Dim tmpLine As String
        ' Parts are read from index 1 upward, so slot 0 of the parsed array is skipped.
        For levelCounter = 1 To UBound(Text)
            tmpLine = Text(levelCounter).Trim
            RemoveQuotes(tmpLine)
            RemoveBraces(tmpLine)
            ' Parts that are blank after their quotes and braces are removed are dropped, so the
            ' stored notes never hold an empty line.
            If tmpLine.Trim <> "" Then
                ItemNotes.Add(tmpLine, "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the reverse of CreateItemNotesFromTag: notes "a" and "b" give "{a},{b}", and no notes
    ''' give "".
    ''' </summary>
    Private Function CreateTagTextFromItemNotes() As String
        Dim MyResult As String = ","
        Dim iCount As Integer

        Dim Result As String = ""
        If ItemNotes.Count = 0 Then Return Result

        Result = "{" & ItemNotes.Item(1).ToString & "}"
        For iCount = 2 To ItemNotes.Count
            Result = Result & MyResult & "{" & ItemNotes.Item(iCount).ToString & "}"
        Next
        Return Result
    End Function

    ''' <summary>
    ''' how many item notes are there
    ''' </summary>
    Public Function ItemNotesCount() As Integer
        Return ItemNotes.Count
    End Function

    ''' <summary>
    ''' return Item notes in a collection, all the notes as items
    ''' </summary>
    Public Function ItemNotesCollection() As Microsoft.VisualBasic.Collection
        Dim result As New Collection
        Dim aNote As Object
        If ItemNotes.Count > 0 Then
            For Each aNote In ItemNotes
                result.Add(aNote)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' return Item notes in one string, separate the notes with " • "
    ''' </summary>
    Public Function ItemNotesText(Optional ByVal Sep As String = " • ") As String
        ' With notes "a", "b" and "c" and the default separator, the result is "a • b • c"; a
        ' single note is returned alone.
        If ItemNotes.Count = 0 Then Return ""
        If ItemNotes.Count = 1 Then Return ItemNotes(1)
        Dim Result As String = ItemNotes(1)
        Dim iCount As Integer
        For iCount = 2 To ItemNotes.Count
            Result = Result & Sep & ItemNotes(iCount)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' return Item notes (line) Index
    ''' </summary>
    Public Function ItemNote(ByVal Index As Integer) As String
        ' Indexes below 1 or above the count return "" instead of raising an error.
        If Index < 1 Then Return ""
        If Index > ItemNotes.Count Then Return ""
        Return ItemNotes(Index)
    End Function


#End Region

#Region " Delete Tag "

    ''' <summary>
    ''' The name is lowercased but not trimmed; "itemnotes" empties the notes, and a tag that is not
    ''' present is ignored.
    ''' </summary>
    Public Sub DeleteTag(ByVal Tag As String)
        Dim deleteMe As String = Tag.ToLower
        Select Case deleteMe
            Case "itemnotes"
                ItemNotes = New StringCollection
            Case Else
                If Tags.ContainsKey(deleteMe) Then Tags.Remove(deleteMe)
        End Select
    End Sub

#End Region

#Region " save / Load "
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        'Start Element
        Writer.WriteStartElement("attackmode")
        ' The name is written first as its own element, since it is kept outside the tag
        ' dictionary.
        Writer.WriteElementString("name", Me.Name)

        Dim tmpKey As String
        Dim tmpValue As String
        Dim aTag As KeyValuePair(Of String, String)
        For Each aTag In Tags
            tmpKey = aTag.Key
            tmpValue = aTag.Value
            ' XML element names cannot hold "$" or "#", so "dmg#" is written as "dmg.num" and
            ' "text$" as "text.str"; XMLRead maps them back.
            If tmpKey.EndsWith("$") Then
                tmpKey = RemoveFromEnd(tmpKey, "$", True)
                tmpKey = tmpKey & ".str"
            ElseIf tmpKey.EndsWith("#") Then
                tmpKey = RemoveFromEnd(tmpKey, "#", True)
                tmpKey = tmpKey & ".num"
            End If
            ' Tags with empty values are not written, so they read back as not set.
            If tmpValue <> "" Then Writer.WriteElementString(tmpKey, tmpValue)
        Next
        If ItemNotesCount() > 0 Then
            tmpKey = "itemnotes"
            tmpValue = CreateTagTextFromItemNotes()
            If tmpValue <> "" Then Writer.WriteElementString(tmpKey, tmpValue)
        End If

        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Reads child elements up to the closing "attackmode" element and stores each element's text
    ''' through the TagItem setter; the reader is left on that end element.
    ''' </summary>
    Public Function XMLRead(ByVal BaseChar As GCACharacter, ByVal reader As System.Xml.XmlReader) As Boolean
        Dim tmpTagName As String = ""
        reader.MoveToElement()

        Do While reader.Read()
            Select Case reader.NodeType
                Case System.Xml.XmlNodeType.Element
                    Dim Name As String = reader.Name
                    tmpTagName = reader.Name
                    ' This reverses the suffix mapping of XMLWrite, so "dmg.num" is stored again
                    ' as the tag "dmg#".
                    If tmpTagName.EndsWith(".str") Then
                        tmpTagName = RemoveFromEnd(tmpTagName, ".str", True)
                        tmpTagName = tmpTagName & "$"
                    ElseIf tmpTagName.EndsWith(".num") Then
                        tmpTagName = RemoveFromEnd(tmpTagName, ".num", True)
                        tmpTagName = tmpTagName & "#"
                    End If
                Case System.Xml.XmlNodeType.Text
                    ' The "name" element goes through the setter to Name, and "itemnotes" is
                    ' parsed back into notes.
                    Me.TagItem(tmpTagName) = reader.Value
                Case System.Xml.XmlNodeType.EndElement
                    ' Stopping here keeps the rest of the document for the caller's own reader
                    ' loop.
                    If reader.Name = "attackmode" Then Exit Do
            End Select
        Loop
        Return True
    End Function

#End Region

#Region " Display Text "


    ''' <summary>
    ''' For one mode with chardamage "2d+1", chararmordivisor "!" and chardamtype "cr", the text is
    ''' "2d+1 (∞) cr"; a radius, when set, is added in parentheses at the end.
    ''' </summary>
    Public Function DamageDisplayText() As String
        Dim tmpDmg As String
        Dim tmpArmorDivisor As String
        Dim MyMode As Mode
        Dim Result As String = ""
        ' With mini-modes, each mode's text is built the same way and the results are joined with
        ' ", ".
        If HasMiniModes Then
            Result = ""
            Dim damageCount = 0
            For Each MyMode In Me.GetMiniModes
                damageCount += 1
                tmpDmg = MyMode.TagItem("chardamage")
                If MyMode.TagItem("chararmordivisor") <> "" Then
                    tmpArmorDivisor = MyMode.TagItem("chararmordivisor")
                    If tmpArmorDivisor = "!" Then tmpArmorDivisor = "∞"
                    tmpDmg = tmpDmg & " (" & tmpArmorDivisor & ")"
                End If
                tmpDmg = tmpDmg & " " & MyMode.TagItem("chardamtype")
                If MyMode.TagItem("charradius") <> "" Then
                    tmpDmg = tmpDmg & " (" & MyMode.TagItem("charradius") & ")"
                End If
                If damageCount = 1 Then
                    Result = tmpDmg
                Else
                    Result = Result & ", " & tmpDmg
                End If
            Next
            Return Result
        Else
            tmpDmg = Me.TagItem("chardamage")
            If Me.TagItem("chararmordivisor") <> "" Then
                tmpArmorDivisor = Me.TagItem("chararmordivisor")
                If tmpArmorDivisor = "!" Then tmpArmorDivisor = "∞"
                tmpDmg = tmpDmg & " (" & tmpArmorDivisor & ")"
            End If
            tmpDmg = tmpDmg & " " & Me.TagItem("chardamtype")
            If Me.TagItem("charradius") <> "" Then
                tmpDmg = tmpDmg & " (" & Me.TagItem("charradius") & ")"
            End If
            Return tmpDmg
        End If
    End Function

#End Region

#Region " GetMiniModes "
    ''' <summary>
    ''' Builds one mode per entry of "minimode_damage"; the entries at the same position in the
    ''' other minimode and char lists and in "dmg" fill the matching tags of that mode.
    ''' </summary>
    Public Function GetMiniModes() As ModeManager
        Dim rv As New ModeManager(MyOwner)

        'full damage tags
        Dim mdamage As String = Me.TagItem("minimode_damage")
        Dim mdivider As String = Me.TagItem("minimode_armordivisor")
        Dim mdamtype As String = Me.TagItem("minimode_damtype")
        Dim mradius As String = Me.TagItem("minimode_radius")

        'Copy normal tags
        Dim chardamage As String = Me.TagItem("chardamage")
        Dim chardivisor As String = Me.TagItem("chararmordivisor")
        Dim chardamtype As String = Me.TagItem("chardamtype")
        Dim charradius As String = Me.TagItem("charradius")

        Dim FullDamage As String = Me.TagItem("dmg")

        ' Count number of mini-modes
        Dim arDamage() As String = ParseArray(mdamage, ",", ParserMatch.BracesParensQuotes)
        Dim arDivisor() As String = ParseArray(mdivider, ",", ParserMatch.BracesParensQuotes)
        Dim arDamType() As String = ParseArray(mdamtype, ",", ParserMatch.BracesParensQuotes)
        Dim arRadius() As String = ParseArray(mradius, ",", ParserMatch.BracesParensQuotes)
        Dim archardamage() As String = ParseArray(chardamage, ",", ParserMatch.BracesParensQuotes)
        Dim archardivisor() As String = ParseArray(chardivisor, ",", ParserMatch.BracesParensQuotes)
        Dim archardamtype() As String = ParseArray(chardamtype, ",", ParserMatch.BracesParensQuotes)
        Dim archarradius() As String = ParseArray(charradius, ",", ParserMatch.BracesParensQuotes)
        Dim arFullDamage() As String = ParseArray(FullDamage, ",", ParserMatch.BracesParensQuotes)

        Dim tmpMode As Mode

        Dim i As Integer
        ' The number of minimode_damage entries sets how many modes are built; if that tag is
        ' empty, an empty manager is returned.
        For i = 1 To UBound(arDamage)
            tmpMode = New Mode
            ' Each mode starts as a full copy of this one (including its notes and the minimode
            ' tags) and then has its own damage tags written over the copy.
            Me.CopyTo(tmpMode)

            'damage tags
            tmpMode.TagItem("damage") = UnFence(arDamage(i), MatchContainers.QuotesBraces)
            ' A shorter list leaves the later modes with an empty value; for example, with two
            ' damage entries but one divisor, the second mode's "armordivisor" is "".
            If i <= UBound(arDivisor) Then
                tmpMode.TagItem("armordivisor") = UnFence(arDivisor(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("armordivisor") = ""
            End If

            If i <= UBound(arDamType) Then
                tmpMode.TagItem("damtype") = UnFence(arDamType(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("damtype") = ""
            End If

            If i <= UBound(arRadius) Then
                tmpMode.TagItem("radius") = UnFence(arRadius(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("radius") = ""
            End If

            'Copy normal damage tags
            If i <= UBound(archardamage) Then
                tmpMode.TagItem("chardamage") = UnFence(archardamage(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("chardamage") = ""
            End If

            If i <= UBound(archardivisor) Then
                tmpMode.TagItem("chararmordivisor") = UnFence(archardivisor(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("chararmordivisor") = ""
            End If

            If i <= UBound(archardamtype) Then
                tmpMode.TagItem("chardamtype") = UnFence(archardamtype(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("chardamtype") = ""
            End If

            If i <= UBound(archarradius) Then
                tmpMode.TagItem("charradius") = UnFence(archarradius(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("charradius") = ""
            End If

            If i <= UBound(arFullDamage) Then
                tmpMode.TagItem("dmg") = UnFence(arFullDamage(i), MatchContainers.QuotesBraces)
            Else
                tmpMode.TagItem("dmg") = ""
            End If
            ' add to manager
            rv.AddMode(tmpMode)
        Next

        'Set index to this mode
        Dim tmpmodesmode As Mode
        ' Every built mode gets this mode's Index, so they all point back to the same position.
        For Each tmpmodesmode In rv
            tmpmodesmode.Index = Index
        Next
        Return rv
    End Function


#End Region

End Class


#Region " ModeBuilder "

''' <summary>
''' Gathers the tag lists of several modes into one table, where each tag keeps a pipe-separated
''' value with one slot per mode added.
''' </summary>
<Serializable()> _
Public Class ModeBuilder

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Row 1 holds tag names and row 2 their pipe-joined values; row 0 and column 0 are unused, so
    ''' an upper bound of 0 for the second dimension means nothing has been added.
    ''' </summary>
    Private ModeTags(,) As String = New String(2, 0) {}

    ''' <summary>
    ''' The list is split into parallel name and value arrays that are read from index 1.
    ''' </summary>
    Public Sub AddMode(ByVal ModeTagList As String)
        Dim tmpName() As String = New String(0) {}
        Dim tmpPack() As String = New String(0) {}
        ReturnTagItems(ModeTagList, tmpName, tmpPack)
        'update array
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim MyUbound As Integer
        Dim Found As Integer
        ' Later modes must line up their values with the slots of the earlier ones, so existing
        ' columns get a new empty slot before the new values are placed.
        If UBound(ModeTags, 2) > 0 Then
            'add a separator to all existing itemdata
            MyUbound = InCount(ModeTags(2, 1), "|") + 1 'pipes equals coma separators
            For iCount = 1 To UBound(ModeTags, 2)
                ModeTags(2, iCount) = ModeTags(2, iCount) + "|"
            Next
            'for each tag name being added
            For iCount = 1 To UBound(tmpName)
                Found = 0 'reset "found flag" to False (0)
                'scan array for the tag name
                For iCount2 = 1 To UBound(ModeTags, 2)
                    If ModeTags(1, iCount2) = tmpName(iCount) Then
                        'found it then append the tag value and set Found=-1 (true)
                        ModeTags(2, iCount2) = ModeTags(2, iCount2) + tmpPack(iCount)
                        Found = -1
                        Exit For
                    End If
                Next
                'if tag not found then add to array
                If Found = 0 Then
                    ReDim Preserve ModeTags(2, iCount2)
                    ModeTags(1, iCount2) = tmpName(iCount)
                    ' A tag first seen in a later mode is padded with one empty slot per earlier
                    ' mode: after two modes, value "3" is stored as "||3".
                    ModeTags(2, iCount2) = StrDup(MyUbound, "|") + tmpPack(iCount)
                End If
            Next
        Else 'first entry so just add it to the array
            ' The first list sets up the table directly, one column per tag, with no pipes.
            ReDim Preserve ModeTags(2, UBound(tmpName))
            For iCount = 1 To UBound(tmpName)
                ModeTags(1, iCount) = tmpName(iCount)
                ModeTags(2, iCount) = tmpPack(iCount)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Empties the table so a new set of modes can be gathered.
    ''' </summary>
    Public Sub Init()
        ReDim ModeTags(2, 0)
    End Sub
    ''' <summary>
    ''' Returns ",mode(name values),tag(values),..." where the mode name is taken from the gathered
    ''' "name" tag, which keeps its own entry in the list as well.
    ''' </summary>
    Public ReadOnly Property ModeList()
        Get
            Dim Index As Integer

            Dim SP As New System.Text.StringBuilder(512)
            For Index = 1 To UBound(ModeTags, 2)
                SP.Append("," & ModeTags(1, Index) & "(" & ModeTags(2, Index) & ")")
            Next
            Dim myList = SP.ToString
            Dim ModeName As String = ReturnTagValueExtractingTag(myList, "name")
            myList = ",mode(" & ModeName & ")" & myList
            Return myList
        End Get
    End Property

End Class


#End Region
