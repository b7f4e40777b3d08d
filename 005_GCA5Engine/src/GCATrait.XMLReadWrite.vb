' Reads a trait back from the character file's XML and writes it out again. On reading, the
' trait's own tags, its modifiers, its attack modes, and the bonuses and conditionals it grants
' are each handled by a block reader that consumes elements up to its own end tag. Control then
' returns to the calling loop, so that loop only ever sees its own closing element. Tag names are
' mapped between the file form and the in-memory form: ".str" becomes "$" and ".num" becomes "#"
' on read, and the reverse on write. XMLWrite emits the tags in a fixed order, puts every
' remaining tag in an "extended" block, and follows with modes, modifiers and the owner's bonus
' block. AddNewMode parses a comma-separated definition into a new or updated mode.
Imports System.Xml

Partial Public Class GCATrait
    Implements ITaggedObject, ICollectibleObject, IModifiableObject

#Region "Tag Read"

    ''' <summary>
    ''' Reads a flat run of tag elements into this trait's tags, stopping at the closing "tags"
    ''' element. Any exception is caught and reported through Notify, and the function returns True
    ''' whether or not reading succeeded.
    ''' </summary>
    Public Function XMLReadTagsFragment(ByVal Reader As XmlReader) As Boolean
        Dim ThisTagName, ThisValue As String
        Reader.MoveToElement()

        ThisTagName = ""

        Try
            ' Each text node is paired with the name of the element read most recently. The
            ' "extended" and "attackmodes" blocks are handed to their own readers, which consume
            ' everything through their closing tags before this loop resumes.
            Do While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        Select Case Reader.Name

                            Case "extended"
                                Call XMLReadExtendedBlock(Me.Owner, Reader)
                            Case "attackmodes"
                                Call XMLReadModesBlock(Me.Owner, Reader)
                            Case Else
                                ThisTagName = Reader.Name
                                ' Converts the file's type suffix to the in-memory suffix, the
                                ' reverse of the mapping in XMLWrite. For example "notes.str"
                                ' becomes "notes$" and "weight.num" becomes "weight#"; names with
                                ' neither suffix are kept as they are.
                                If ThisTagName.EndsWith(".str") Then
                                    ThisTagName = RemoveFromEnd(ThisTagName, ".str", True)
                                    ThisTagName &= "$"
                                ElseIf ThisTagName.EndsWith(".num") Then
                                    ThisTagName = RemoveFromEnd(ThisTagName, ".num", True)
                                    ThisTagName &= "#"
                                End If

                        End Select

                    Case XmlNodeType.Text
                        ' Text that arrives before any element has been seen is stored under the
                        ' empty tag name, because ThisTagName starts as "".
                        Me.TagItem(ThisTagName) = Reader.Value

                    Case XmlNodeType.EndElement
                        ' Only the closing "tags" element ends the loop. End tags of the
                        ' individual tag elements are passed over, so ThisTagName keeps its last
                        ' value until the next element start replaces it.
                        If Reader.Name = "tags" Then

                            Exit Do
                        End If
                End Select

            Loop

        Catch ex As Exception
            Call Notify("GCATrait.XMLReadTagsFragment: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.None)
        End Try

        ' Always True, so a caller cannot tell from the return value that an exception was
        ' reported above.
        Return True
    End Function

    ''' <summary>
    ''' Reads one trait element, starting with the reader positioned on the opening "trait" tag so
    ''' that its "type" and "idkey" attributes can be fetched. It then walks the children until the
    ''' closing "trait" tag. IssueNewKeys is passed only to the modifier reader, where it switches
    ''' on the repair rules.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader, Optional ByVal IssueNewKeys As Boolean = False) As Boolean

        Dim ThisTagName, ThisValue, AttribName, AttribValue As String

        ThisTagName = ""

        AttribName = Reader.GetAttribute("type")
        AttribValue = Reader.GetAttribute("idkey")
        ' The "type" attribute is turned into this trait's list type by GetListToUseFromName;
        ' XMLWrite produces it from ItemType with ReturnListNameNew.
        Me.ItemType = GetListToUseFromName(AttribName)

        ' CLng raises an exception for text that is not numeric. Unlike XMLReadTagsFragment, this
        ' function has no handler, so the exception reaches the caller.
        Me.IDKey = CLng(AttribValue)

        Reader.MoveToElement()

        ' The grouping elements that XMLWrite emits ("calcs", "armordata", "ref") fall into Case
        ' Else and briefly become ThisTagName. They hold no text of their own, so each child
        ' element's name replaces them before any value is stored, and the groups are flattened
        ' back into plain tags.
        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element

                    Select Case Reader.Name
                        Case "modifiers"
                            Me.XMLReadModsBlock(Me.Owner, Reader, IssueNewKeys)

                        Case "bonuses"
                            Call XMLReadBonusesBlock(Me.Owner, Reader)

                        Case "conditionals"
                            Call XMLReadConditionalsBlock(Me.Owner, Reader)

                        Case "extended"
                            Call XMLReadExtendedBlock(Me.Owner, Reader)

                        Case "attackmodes"
                            Call XMLReadModesBlock(Me.Owner, Reader)

                        Case Else
                            ThisTagName = Reader.Name
                            If ThisTagName.EndsWith(".str") Then
                                ThisTagName = RemoveFromEnd(ThisTagName, ".str", True)
                                ThisTagName &= "$"
                            ElseIf ThisTagName.EndsWith(".num") Then
                                ThisTagName = RemoveFromEnd(ThisTagName, ".num", True)
                                ThisTagName &= "#"
                            End If

                    End Select


                Case XmlNodeType.Text

                    ' A saved "childkeylist" is compared without regard to case and is stored
                    ' under "pendingchildkeylist" rather than under its own name. Every other tag
                    ' is stored under its mapped name.
                    If ThisTagName.ToLower = "childkeylist" Then
                        Me.TagItem("pendingchildkeylist") = Reader.Value
                    Else
                        Me.TagItem(ThisTagName) = Reader.Value
                    End If


                Case XmlNodeType.EndElement
                    ' The nested block readers consume their own closing tags, so the only closing
                    ' "trait" that reaches this test is the one for this element.
                    If Reader.Name = "trait" Then


                        Exit Do
                    End If
            End Select

        Loop

        Return True

    End Function

    ''' <summary>
    ''' Reads the "extended" block that XMLWrite produces for tags that have no fixed element. The
    ''' block is a series of extendedtag elements, each holding a tagname and a tagvalue. The values
    ''' go into this trait's tags; BaseChar is not used here.
    ''' </summary>
    Private Function XMLReadExtendedBlock(ByVal BaseChar As GCACharacter, ByVal reader As System.Xml.XmlReader) As Boolean
        Dim tagname As String
        ' Mode tracks which text is expected next: 1 means the text is a tag name, 2 means it is
        ' the value for that name, and 0 means the text is ignored.
        Dim Mode As Integer
        Dim retvalue As Boolean

        tagname = ""
        Mode = 0

        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    Select Case reader.Name
                        Case "tagname"
                            Mode = 1
                        Case "tagvalue"
                            Mode = 2
                        Case Else
                            ' Any other element, including each new extendedtag, clears the
                            ' pending name. This keeps a name that never received a value from
                            ' pairing with the value of the next entry.
                            tagname = ""
                            Mode = 0
                    End Select
                Case XmlNodeType.Text
                    Select Case Mode
                        Case 1
                            tagname = reader.Value
                            ' For example, the pair tagname "bonus.num" and tagvalue "3" is stored
                            ' as TagItem("bonus#") = "3".
                            If tagname.EndsWith(".str") Then
                                tagname = RemoveFromEnd(tagname, ".str", True)
                                tagname &= "$"
                            ElseIf tagname.EndsWith(".num") Then
                                tagname = RemoveFromEnd(tagname, ".num", True)
                                tagname &= "#"
                            End If
                        Case 2
                            ' A value is stored only when a name was read before it, and both are
                            ' reset afterwards, so a stray tagvalue with no tagname is dropped. An
                            ' empty tagvalue element produces no text node, so nothing is stored
                            ' for that tag.
                            If tagname <> "" Then
                                Me.TagItem(tagname) = reader.Value
                            End If
                            tagname = ""
                            Mode = 0
                    End Select
                Case XmlNodeType.EndElement
                    If reader.Name = "extended" Then


                        Exit Do
                    End If
            End Select
        Loop

        Return True

    End Function

#End Region
#Region "XML Read Mods Block"
    ''' <summary>
    ''' Reads each "modifier" element into a new GCAModifier owned by this trait and adds it to Mods
    ''' under the modifier's CollectionKey. When IssueNewKeys is False every modifier read is added.
    ''' When it is True, a modifier is skipped if this trait or the modifier has a non-empty
    ''' "locked" tag, or if Mods already holds a modifier with the same full name.
    ''' </summary>
    Public Function XMLReadModsBlock(ByVal BaseChar As GCACharacter, ByVal reader As System.Xml.XmlReader, Optional ByVal IssueNewKeys As Boolean = False) As Boolean

        Dim newmod As GCAModifier
        Dim addmod As Boolean
        Dim index As Integer

        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    If reader.Name = "modifier" Then
                        ' The new modifier's Owner is set before its XMLRead runs, so the modifier
                        ' can refer to this trait while it reads.
                        newmod = New GCAModifier
                        newmod.Owner = Me
                        newmod.XMLRead(BaseChar, reader, IssueNewKeys)

                        addmod = True

                        If IssueNewKeys Then
                            'don't add a mod that's locked, but ok to add again in repair mode an existing mod unless it's locked
                            If Me.TagItem("locked") <> "" OrElse newmod.TagItem("locked") <> "" Then
                                addmod = False
                            Else
                                'NOTE:  For repair purposes we usually do not add a mod if one with that name already exists.
                                For index = 1 To Me.Mods.Count
                                    ' Names are compared after LCase, so an existing "Accurate"
                                    ' blocks a new "ACCURATE". Mods is indexed from 1.
                                    If LCase(Me.Mods.Item(index).FullName) = LCase(newmod.FullName) Then
                                        addmod = False
                                        Exit For
                                    End If
                                Next index
                            End If
                        End If

                        If addmod Then Me.Mods.Add(newmod, newmod.CollectionKey)

                    End If
                ' Text nodes at this level are ignored; only modifier elements and the closing
                ' "modifiers" tag matter.
                Case XmlNodeType.Text
                Case XmlNodeType.EndElement
                    If reader.Name = "modifiers" Then


                        Exit Do
                    End If
            End Select
        Loop

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Read the attack modes block
    ''' </summary>
    Private Function XMLReadModesBlock(ByVal BaseChar As GCACharacter, ByVal reader As System.Xml.XmlReader) As Boolean

        ' A new ModeManager replaces any modes the trait already had, so a trait with two
        ' "attackmodes" blocks keeps only the second. The result of the manager's XMLRead is
        ' returned unchanged.
        Modes = New ModeManager(Me)

        Return Modes.XMLRead(BaseChar, reader)

    End Function

#Region "XML Read Bonuses Block"
    ''' <summary>
    ''' Each "bonus" element becomes a Bonus whose Owner is this trait. The bonus is given a
    ''' temporary key before it reads itself. It is then added to the character's Bonuses and
    ''' CachedBonuses, not to any list on the trait. Other elements inside the block are ignored.
    ''' </summary>
    Private Function XMLReadBonusesBlock(ByVal BaseChar As GCACharacter, ByVal reader As System.Xml.XmlReader) As Boolean

        Dim newbonus As Bonus


        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    If reader.Name = "bonus" Then
                        newbonus = New Bonus
                        newbonus.Owner = Me
                        ' The key is set before XMLRead runs; whether the saved data replaces it
                        ' depends on Bonus.XMLRead.
                        newbonus.IDKey = NewTempKey()
                        newbonus.XMLRead(reader)

                        ' The same Bonus object goes into both character lists, so a change made
                        ' through one list shows in the other.
                        BaseChar.Bonuses.Add(newbonus)
                        BaseChar.CachedBonuses.Add(newbonus)
                    End If
                Case XmlNodeType.EndElement
                    If reader.Name = "bonuses" Then
                        Exit Do
                    End If
            End Select
        Loop

        Return True

    End Function
#End Region
#Region "XML Read Conditionals Block"
    ''' <summary>
    ''' Works like XMLReadBonusesBlock, but the bonuses read here go into the character's
    ''' Conditionals and CachedConditionals lists and the loop stops at the closing "conditionals"
    ''' tag.
    ''' </summary>
    Private Function XMLReadConditionalsBlock(ByVal BaseChar As GCACharacter, ByVal reader As System.Xml.XmlReader) As Boolean
        Dim newbonus As Bonus


        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    If reader.Name = "bonus" Then
                        newbonus = New Bonus
                        newbonus.Owner = Me
                        newbonus.IDKey = NewTempKey()
                        newbonus.XMLRead(reader)

                        BaseChar.Conditionals.Add(newbonus)
                        BaseChar.CachedConditionals.Add(newbonus)
                    End If
                Case XmlNodeType.EndElement
                    If reader.Name = "conditionals" Then
                        Exit Do
                    End If
            End Select
        Loop

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Writes this trait as a "trait" element. The type and idkey attributes come first, then a
    ''' fixed sequence of named tags: some sit directly under "trait" and others are grouped in
    ''' "calcs", "armordata" and "ref". Modes, an "extended" block holding whatever remains in
    ''' FinalTagList, the modifiers, and the owner's bonus block for this trait's IDKey follow.
    ''' XMLRead and XMLReadExtendedBlock read this layout back.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Dim ThisTagValue, ThisTagName As String
        Dim ThisExt As System.Collections.Generic.KeyValuePair(Of String, String)
        Dim index As Integer
        Dim FinalTagList As System.Collections.Generic.Dictionary(Of String, String)
        Dim RemoveRetVal As Boolean = False

        Writer.WriteStartElement("trait")

        Writer.WriteAttributeString("type", ReturnListNameNew(ItemType))
        Writer.WriteAttributeString("idkey", IDKey.ToString)

        ' FinalTagList is the working set of tags for this write. The extended block near the end
        ' writes out whatever entries it still holds.
        FinalTagList = TagDictionaryDeep
        ThisTagValue = ""

        'do all the properties that are not exempted from the TagDictionary
        RemoveRetVal = FinalTagList.Remove("adds")
        RemoveRetVal = FinalTagList.Remove("creates")
        RemoveRetVal = FinalTagList.Remove("x")
        RemoveRetVal = FinalTagList.Remove("replacetags")
        RemoveRetVal = FinalTagList.Remove("ocount")
        RemoveRetVal = FinalTagList.Remove("displaycost")
        RemoveRetVal = FinalTagList.Remove("locks")
        RemoveRetVal = FinalTagList.Remove("hides")
        RemoveRetVal = FinalTagList.Remove("race")
        RemoveRetVal = FinalTagList.Remove("charheight")
        RemoveRetVal = FinalTagList.Remove("charweight")


        ThisTagName = "name"
        ' Every tag element goes through FileWriteGCA5TagElement with FinalTagList. The fourth
        ' argument is True only for "points", "score" and "level".
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "nameext"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "parentkey"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "childkeylist"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "bonuslist"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "conditionallist"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "needscheck"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "taboofailed"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "symbol"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "cat"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "tl"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ' The fields written here depend on the trait's type. Stats get points and score; skills
        ' and spells get points, type, step and stepoff; equipment gets cost, count and weight but
        ' no points; advantages, disadvantages and every other type get points only.
        Select Case ItemType

            Case TraitTypes.Stats
                ThisTagName = "points"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, True, False)

                ThisTagName = "score"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, True, False)

            Case TraitTypes.Skills, TraitTypes.Spells  'ugh!  The skills can also have att / dif associations for self or from others
                ThisTagName = "points"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, True, False)
                ThisTagName = "type"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

                ThisTagName = "step"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
                ThisTagName = "stepoff"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

            Case TraitTypes.Equipment
                ThisTagName = "cost"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
                ThisTagName = "count"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
                ThisTagName = "weight"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
            Case TraitTypes.Ads, TraitTypes.Disads
                ThisTagName = "points"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, True, False)
            Case Else
                ThisTagName = "points"
                FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, True, False)
        End Select


        ThisTagName = "level"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, True, False)
        ThisTagName = "parrylevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "blocklevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "hide"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "lock"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)


        ThisTagName = "displaynameformula"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "vars"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ' The "calcs", "armordata" and "ref" wrappers exist only in the file. On reading, XMLRead
        ' passes through them and stores their children as ordinary tags.
        Writer.WriteStartElement("calcs")
        ThisTagName = "cost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "sd"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "deflevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "deffrom"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "deffromid"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ThisTagName = "pointmult"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "levelmult"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "syslevels"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "bonuslevels"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "extralevels"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "baselevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "basepoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "multpoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "apppoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "premodspoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "childpoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "baseapppoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "defpoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "extrapoints"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ThisTagName = "basecost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "baseweight"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "childrencosts"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "childrenweights"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "precountcost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "precountweight"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "premodscost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "preformulacost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "preformulaweight"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "postformulacost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "postformulaweight"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "prechildrencost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "prechildrenweight"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ThisTagName = "basevalue"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "maxscore"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "minscore"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "up"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "down"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "step"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "round"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ThisTagName = "basescore"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "parryat"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "blockat"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "upto"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "downto"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "levelnames"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ' Each WriteStartElement in this method must be matched by a WriteEndElement in the same
        ' order, or the elements that follow will be nested in the wrong parent.
        Writer.WriteEndElement() 'end calcs

        Writer.WriteStartElement("armordata")
        ThisTagName = "dr"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "chardr"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "db"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "chardb"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "chardeflect"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "charfortify"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "location"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "coverage"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "charlocation"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "locationcoverage"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "aa"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "drnotes"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        Writer.WriteEndElement() 'end armordata

        Writer.WriteStartElement("ref")
        ThisTagName = "basedon"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "page"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "usernotes"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "familiarities"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "description"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "units"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "shortcat"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "prereqcount"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "magery"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "class"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "time"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "duration"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "castingcost"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "countasneed"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "ident"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "needs"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "gives"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "conditional"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "taboo"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "default"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "mods"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "initmods"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "techlvl"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "load"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "keep"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "owned"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "locked"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "owns"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "pkids"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "ndl"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "highlight"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False) 'only issued by scripts
        ThisTagName = "highlightme"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False) 'set during running
        ThisTagName = "hideme"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False) 'set during running
        ThisTagName = "collapse"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "collapseme"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "gms"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "mainwin"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "display"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "isparent"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "noresync"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "disadat"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "brokenlinks"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "linked"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "linkedname"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "linkedfrom"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "linkedfromnames"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "weightcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "weightcapacitylevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "overweightcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "overweightcapacityby"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "countcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "countcapacitylevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "overcountcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "overcountcapacityby"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "childcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "childcapacitylevel"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "overchildcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "overchildcapacityby"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "charunits"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "weightcapacityunits"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "charweightcapacity"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)
        ThisTagName = "charweightcapacityunits"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ThisTagName = "vttnotes"
        FileWriteGCA5TagElement(ThisTagName, FinalTagList, Writer, False, False)

        ' appliedsymbols is read with TagItem and written directly, not through
        ' FileWriteGCA5TagElement, and only when its value is not empty.
        ThisTagValue = TagItem("appliedsymbols")
        If ThisTagValue <> "" Then
            Writer.WriteElementString("appliedsymbols", ThisTagValue)
        End If

        ' Closes the "ref" element opened above; the "trait" element stays open for the blocks
        ' that follow.
        Writer.WriteEndElement()

        ' Modes must already be set; the only assignment shown is in XMLReadModesBlock, so a trait
        ' that never had one must be given a ModeManager elsewhere before it is written.
        Me.Modes.XMLWrite(Writer)

        ' The "extended" block is written only when tags remain, and its count attribute gives the
        ' number of entries it contains.
        If FinalTagList.Count > 0 Then
            Writer.WriteStartElement("extended")

            Writer.WriteAttributeString("count", FinalTagList.Count)

            For Each ThisExt In FinalTagList
                ThisTagName = ThisExt.Key
                ThisTagValue = ThisExt.Value

                ' Reverses the read-side mapping, so "weight#" is written as "weight.num" and
                ' "notes$" as "notes.str"; XMLReadExtendedBlock turns them back on load.
                If ThisTagName.EndsWith("$") Then
                    ThisTagName = RemoveFromEnd(ThisTagName, "$", True)
                    ThisTagName &= ".str"
                ElseIf ThisTagName.EndsWith("#") Then
                    ThisTagName = RemoveFromEnd(ThisTagName, "#", True)
                    ThisTagName &= ".num"
                End If

                Writer.WriteStartElement("extendedtag")
                ' Tag names are lowercased as they are written, so a key stored with capitals is
                ' read back in lower case.
                Writer.WriteElementString("tagname", ThisTagName.ToLower)
                Writer.WriteElementString("tagvalue", ThisTagValue)

                Writer.WriteEndElement()
            Next

            Writer.WriteEndElement()
        End If

        ' The modifiers block is written only when Mods is not empty. Mods is indexed from 1 to
        ' Count, and each modifier writes its own element.
        If Mods.Count > 0 Then
            Writer.WriteStartElement("modifiers")

            Writer.WriteAttributeString("count", Mods.Count)

            For index = 1 To Mods.Count
                Mods.Item(index).XMLWrite(Writer)
            Next

            Writer.WriteEndElement()
        End If

        'if the character has bonuses from this item, write those to the file
        Me.MyOwner.FileWriteGCA5BonusBlock(Me.IDKey, Writer)

        ' Closes the "trait" element that was opened at the start of this method.
        Writer.WriteEndElement()

    End Sub


#Region " Mode Handling "
    ''' <summary>
    ''' Adds a new Mode to the ListOfModes
    ''' </summary>
    ''' <param name="NewModeData">A string containing the comma separated data</param>
    ''' <returns>the index of the new mode in ListOfModes</returns>
    Public Function AddNewMode(ByVal NewModeData As String) As Integer
        ' Returns 0 when the data has no separating comma or when AddMode refuses the new mode.
        ' Returns -1 when a mode with the same name already exists and its data was updated
        ' instead.
        Dim commaindex As Integer

        Dim ItemParser As Parser
        Dim NewModeName, NewFieldname() As String
        Dim NewFieldcontents() As String

        Dim index As Integer

        Dim NewMode As Mode

        ItemParser = New Parser

        ' Finds the first comma that is not inside braces, parentheses or quotes, so commas inside
        ' a field's contents do not split off the name.
        commaindex = ItemParser.InStrWithMatching(NewModeData, ",", ParserMatch.BracesParensQuotes, 1)

        If commaindex > 0 Then
            ' For example, "Thrust, a(1), b(2)" splits into the name "Thrust" and the remainder
            ' "a(1), b(2)"; both parts are trimmed.
            NewModeName = Trim(Left(NewModeData, commaindex - 1))
            NewModeData = Trim(Mid(NewModeData, commaindex + 1))
        Else
            Notify("Tried to add new mode to " & Me.FullName & " but the data was formatted incorrectly: " & NewModeData, Priority.Red)
            Return 0
        End If

        ReDim NewFieldname(0)
        ReDim NewFieldcontents(0)

        ' ReturnTagItems fills the two parallel arrays with field names and contents. Both loops
        ' below read them from index 1 up to UBound, so index 0 is never used.
        ReturnTagItems(NewModeData, NewFieldname, NewFieldcontents)

        'Does an item with that mode already exist?

        For index = 1 To Me.Modes.Count
            ' Mode names are compared in lower case, so "thrust" matches an existing "Thrust". The
            ' first match updates that mode and ends the method.
            If NewModeName.ToLower = Me.Modes.Name(index).ToLower Then
                Notify("" & Me.FullName & " mode '" & NewModeName & "' already exists, updating data instead.", Priority.None)
                Call Me.UpdateExistingModeData(index, NewFieldname, NewFieldcontents)
                Return -1
            End If
        Next

        'if not, create a new mode and add it
        NewMode = New Mode(Me)
        NewMode.Name = NewModeName
        ' When AddMode succeeds, the new mode's index is taken to be Modes.Count. That index is
        ' passed for each field and then returned to the caller.
        If Me.Modes.AddMode(NewMode) Then
            For index = 1 To UBound(NewFieldname)
                ' commaindex is reused here only to receive the return value of AddNewModeAddData.
                commaindex = Me.AddNewModeAddData(NewMode, Me.Modes.Count, NewFieldname(index), NewFieldcontents(index))
            Next index
            Return Me.Modes.Count
        Else
            Notify("" & Me.FullName & " mode '" & NewModeName & "' could not be created because it already exists.", Priority.None)
            Return 0
        End If

    End Function
#End Region

End Class
