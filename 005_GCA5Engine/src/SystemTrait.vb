' Holds one library trait as a name, name extension, category and a dictionary of other tags,
' along with an optional per-file log of changes made to it. NewTagList parses a comma-separated
' name(value) tag list through ReturnTagItems into these fields. Repeated tags are merged or
' replaced and reported, and TagList writes the same data back in that form, touch log included.
' TagItem is the single read and write path: it routes the built-in names to properties and every
' other name to the tag dictionary. The segment insert and replace functions edit tags in place
' and return the earlier values as a segment. The tag dictionary and the touch log only exist
' after InitializeData, which the constructor calls.
Imports System.Text

<Serializable()> Public Class SystemTrait
    Implements ITaggedObject, ICollectibleObject

    ''' <summary>
    ''' Maps a file name to a Collection of log entries, each keyed by its own text. TagList writes
    ''' it out and the touchlist case of NewTagList reads it back.
    ''' </summary>
    Private TouchList As New Dictionary(Of String, Collection)

    ''' <summary>
    ''' Stored untyped. The Owner property casts it back to GCALibrary, and InitializeData resets it
    ''' to Nothing on a full clear.
    ''' </summary>
    Private MyOwner As Object
    Public Mods As New SortedModCollection
    ''' <summary>
    ''' Keys arrive lowercased when set through TagItem, while NewTagList adds them exactly as
    ''' ReturnTagItems returns them. Name, NameExt and Category live in their own fields and are
    ''' never stored here by TagItem.
    ''' </summary>
    Private Tags As Dictionary(Of String, String)
    Public SymbolNames As Collection

    'Attributes Common to all Items
    Private pName As String
    ''' <summary>
    ''' Each of the lowercase copies below is refreshed only by the matching property setter.
    ''' </summary>
    Private pNameExt As String
    Private plCaseName As String
    Private plCaseNameExt As String
    Private pCollectionKey As String = ""
    ''' <summary>
    ''' The value must not be Nothing, because the setter calls ToLower on it to keep LCaseName in
    ''' step.
    ''' </summary>
    Public Property Name As String
        Get
            Return pName
        End Get
        Set(value As String)
            pName = value
            plCaseName = pName.ToLower
        End Set
    End Property
    Public Property NameExt As String
        Get
            Return pNameExt
        End Get
        Set(value As String)
            pNameExt = value
            plCaseNameExt = pNameExt.ToLower
        End Set
    End Property
    Public ReadOnly Property LCaseName As String
        Get
            Return plCaseName
        End Get
    End Property
    Public ReadOnly Property LCaseNameExt As String
        Get
            Return plCaseNameExt
        End Get
    End Property
    ''' <summary>
    ''' Joins the numeric ItemType with the lowercased FullName: ItemType 3 and FullName "Sword
    ''' (Short)" give "3sword (short)".
    ''' </summary>
    Public ReadOnly Property CollectionKey As String
        Get
            Return ItemType & FullName.ToLower
        End Get
    End Property

    Public Property ItemType As Integer = 0
    Public Property IDKey As Long = 0 Implements ICollectibleObject.IDKey
    Public Property Flag As Integer = 0
    Public Property BuildIcon As Integer = 0
    Public Property Category As String = ""
    Public Property DisplayString As String = ""
    Public Property DisplayStringShort As String = ""
    Public Property ListDisplayCost As String = ""
    Public Property ListDisplayWeight As String = ""
    'the next two properties are only used when reading from file (Indexing and Engine Startup, ToolStrip Items only)
    Public Property FilePos As Long = 0
    Public Property TagListLength As Integer = 0

    Public Property Owner As GCALibrary
        Get
            Return CType(MyOwner, GCALibrary)
        End Get
        Set(value As GCALibrary)
            MyOwner = value
        End Set
    End Property
    Public ReadOnly Property OwnerObject As Object
        Get
            Return MyOwner
        End Get
    End Property
    ''' <summary>
    ''' TagItem("displayname") already falls back to FullNameTL when the tag is absent, so the Else
    ''' branch here matters when the tag exists but is empty.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            Dim strDisplayName As String = Me.TagItem("displayname")

            If strDisplayName <> "" Then
                Return strDisplayName
            Else
                Return FullNameTL
            End If
        End Get
    End Property
    ''' <summary>
    ''' Appends the extension in parentheses only when it is non-empty: Name "Guns" and NameExt
    ''' "Pistol" give "Guns (Pistol)".
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Dim workingString As String = ""
            If NameExt <> "" Then
                workingString = " (" & NameExt & ")"
            End If
            workingString = Name & workingString
            Return workingString
        End Get
    End Property
    ''' <summary>
    ''' Only whether the tl tag is non-empty matters; its value is never inserted. Name
    ''' "Lockpicking", tl "3" and NameExt "Safes" give "Lockpicking/TL (Safes)".
    ''' </summary>
    Public ReadOnly Property FullNameTL As String
        Get
            Dim workingstring As String = Name
            Dim strTL As String = Me.TagItem("tl")
            If strTL <> "" Then
                workingstring = workingstring & "/TL"
            End If
            If NameExt <> "" Then
                workingstring = workingstring & " (" & NameExt & ")"
            End If
            Return workingstring
        End Get
    End Property
    ''' <summary>
    ''' The lookup ignores case because the tag is lowercased first. Built-in names are computed
    ''' from properties, any other name comes from Tags, and an unknown tag yields an empty string.
    ''' </summary>
    Default Public Property TagItem(ByVal Tag As String) As String Implements ITaggedObject.TagItem
        Get
            Dim workingString As String
            Dim lTag As String = Tag.ToLower
            Select Case lTag
                Case = "itemtype"
                    Return ReturnListName(ItemType)
                Case = "traittype"
                    workingString = ReturnListNameNew(ItemType)
                    Return workingString
                Case = "traittypelong"
                    workingString = ReturnLongListName(ItemType)
                    Return workingString
                Case = "name"
                    Return Name
                Case = "nameext"
                    Return NameExt
                Case = "fullname"
                    Return FullName
                Case = "fullnametl"
                    Return FullNameTL
                Case = "cat"
                    Return Category
                Case = "displayname"
                    If Tags.ContainsKey(lTag) Then
                        Return Tags(lTag)
                    Else
                        Return FullNameTL
                    End If
                Case Else
                    If Tags.ContainsKey(lTag) Then
                        Return Tags(lTag)
                    Else
                        Return ""
                    End If
            End Select

            Return workingString
        End Get
        Set(ByVal value As String)
            ' The value is trimmed before it is stored, so it must not be Nothing. Computed names
            ' such as fullname and fullnametl are silently ignored, and so is invisible.
            Dim newValue As String = value.Trim
            Dim lTag As String = Tag.ToLower
            Select Case lTag
                Case = "name"
                    Name = newValue
                Case = "nameext"
                    NameExt = newValue
                Case = "cat"
                    Category = newValue
                Case = "fullname"
                    Exit Property 'Insurance against idiots.
                Case = "fullnametl"
                    Exit Property 'Insurance against idiots.
                Case = "cat"
                    Exit Property 'Insurance against idiots.
                Case = "invisible"
                    Exit Property
                Case Else
                    If Tags.ContainsKey(lTag) Then
                        Tags(lTag) = newValue
                    Else
                        Tags.Add(lTag, newValue)
                    End If
            End Select


        End Set
    End Property
    ''' <summary>
    ''' Returns a copy, so callers cannot change Tags through it. Name, NameExt and Category are not
    ''' included.
    ''' </summary>
    Public ReadOnly Property TagDictionary As Dictionary(Of String, String)
        Get
            Dim workingDictionary As New Dictionary(Of String, String)

            For Each S In Tags
                workingDictionary.Add(S.Key, S.Value)
            Next
            Return workingDictionary

        End Get
    End Property
    ''' <summary>
    ''' Adds name always and nameext only when it is not blank, then every entry from Tags. Category
    ''' is not added.
    ''' </summary>
    Public ReadOnly Property TagDictionaryExpanded As Dictionary(Of String, String) Implements ITaggedObject.TagDictionaryExpanded
        Get
            Dim workingDictionary As New Dictionary(Of String, String)
            workingDictionary.Add("name", Name)
            If Not String.IsNullOrWhiteSpace(NameExt) Then
                workingDictionary.Add("nameext", NameExt)
            End If
            For Each S In Tags
                workingDictionary.Add(S.Key, S.Value)
            Next
            Return workingDictionary

        End Get
    End Property
    ''' <summary>
    ''' Every entry starts with a comma, so the result does too. Name "Guns", Category "Combat" and
    ''' a tag points=2 give ",name(Guns),cat(Combat),points(2)".
    ''' </summary>
    Public ReadOnly Property TagList As String
        Get
            Dim resultString As String
            Dim Output As New StringBuilder(512)
            Output.Append(",name(" & Name & ")")
            If Not String.IsNullOrWhiteSpace(NameExt) Then
                Output.Append(",nameext(" & NameExt & ")")
            End If
            If Not String.IsNullOrWhiteSpace(Category) Then
                Output.Append(",cat(" & Category & ")")
            End If
            For Each S In Tags
                Output.Append("," & S.Key & "(" & S.Value & ")")
            Next
            ' The log is written as touchlist({{file},{entry}},...) with a trailing comma inside
            ' the parentheses. NewTagList skips the blank record that comma leaves.
            If TouchList.Count > 0 Then
                Output.Append(",touchlist(")
                For Each KV In TouchList
                    Dim FileName As String = KV.Key
                    Dim ListEntries As Collection = KV.Value
                    For Each LogEntry As String In ListEntries
                        Output.Append("{{" & FileName & "},{" & LogEntry & "}},")
                    Next
                Next
                Output.Append(")")
            End If

            resultString = Output.ToString
            Return resultString
        End Get
    End Property
    ''' <summary>
    ''' ClearTagData resets names, display strings and tags first, but it keeps ItemType, IDKey,
    ''' Owner, TouchList and SymbolNames. ItemType should therefore be set before calling, because
    ''' the end of this method reads it. The arrays filled by ReturnTagItems are used from index 1
    ''' upward.
    ''' </summary>
    Public Sub NewTagList(NewTagData As String, Optional CurrentFileBeingProcessed As String = "")
        ClearTagData()
        Dim intLoop As Integer
        Dim TagNames(0) As String
        Dim Values(0) As String
        ReturnTagItems(NewTagData, TagNames, Values)
        For intLoop = 1 To UBound(TagNames)
            ' Blank tag names are skipped. The names are then compared exactly as ReturnTagItems
            ' returned them.
            If String.IsNullOrWhiteSpace(TagNames(intLoop)) = False Then
                Select Case TagNames(intLoop)
                    Case = "name"
                        ' When name is repeated, the later value wins. Messages appear only in
                        ' verbose mode, and a touch entry is logged only when a file name was
                        ' passed in.
                        If Name <> "" AndAlso EngineConfig.VerboseBookProcessing Then
                            Notify("System Trait: " & FullName, Priority.Red)
                            Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                            Notify(Indent(1) & TagNames(intLoop), Priority.Blue)
                            Notify(Indent(1) & "Replacing Value:", Priority.Red)
                            Notify(Indent(1) & Name, Priority.None)
                            Notify(Indent(1) & "with:", Priority.Red)
                            Notify(Indent(1) & Values(intLoop), Priority.None)
                            Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        If CurrentFileBeingProcessed <> "" AndAlso Name <> "" Then
                            AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'Name' replaced with: '" & Values(intLoop) & "'.")
                        End If
                        Name = Values(intLoop)
                    ' Handled the same way as name: a repeated nameext overwrites the earlier one.
                    Case = "nameext"
                        If NameExt <> "" AndAlso EngineConfig.VerboseBookProcessing Then
                            Notify("System Trait: " & FullName, Priority.Red)
                            Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                            Notify(Indent(1) & TagNames(intLoop), Priority.Blue)
                            Notify(Indent(1) & "Replacing Value:", Priority.Red)
                            Notify(Indent(1) & NameExt, Priority.None)
                            Notify(Indent(1) & "with:", Priority.Red)
                            Notify(Indent(1) & Values(intLoop), Priority.None)
                            Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        If CurrentFileBeingProcessed <> "" AndAlso NameExt <> "" Then
                            AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'NameExt' replaced with: '" & Values(intLoop) & "'.")
                        End If
                        NameExt = Values(intLoop)
                    ' A repeated cat is not replaced. InsertListIntoList folds the new value into
                    ' the existing Category, and the log records the merged result.
                    Case = "cat"
                        If Category <> "" Then
                            If EngineConfig.VerboseBookProcessing Then
                                Notify("System Trait: " & FullName, Priority.Red)
                                Notify(Indent(1) & "Alert: Duplicate Tag:", Priority.Orange)
                                Notify(Indent(1) & TagNames(intLoop), Priority.Blue)
                                Notify(Indent(1) & "Merging Existing Value:", Priority.Orange)
                                Notify(Indent(1) & Category, Priority.None)
                                Notify(Indent(1) & "with:", Priority.Orange)
                                Notify(Indent(1) & Values(intLoop), Priority.None)
                            End If
                            InsertListIntoList(Values(intLoop), Category)
                            If EngineConfig.VerboseBookProcessing Then
                                Notify(Indent(1) & "New Value:", Priority.Orange)
                                Notify(Indent(1) & Category, Priority.Blue)
                                Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                            End If
                            If CurrentFileBeingProcessed <> "" Then
                                AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'Cat' merged with: '" & Category & "'.")
                            End If

                        Else
                            Category = Values(intLoop)
                        End If
                    ' Repeated x tags are merged into the stored value in the same way as cat
                    ' rather than overwritten.
                    Case = "x"
                        If Tags.ContainsKey(TagNames(intLoop)) Then
                            If EngineConfig.VerboseBookProcessing Then
                                Notify("System Trait: " & FullName, Priority.Red)
                                Notify(Indent(1) & "Alert: Duplicate Tag:", Priority.Orange)
                                Notify(Indent(1) & TagNames(intLoop), Priority.Blue)
                                Notify(Indent(1) & "Merging Existing Value:", Priority.Orange)
                                Notify(Indent(1) & Me.Tags(TagNames(intLoop)), Priority.None)
                                Notify(Indent(1) & "with:", Priority.Orange)
                                Notify(Indent(1) & Values(intLoop), Priority.None)
                            End If
                            InsertListIntoList(Values(intLoop), Me.Tags(TagNames(intLoop)))
                            If EngineConfig.VerboseBookProcessing Then
                                Notify(Indent(1) & "New Value:", Priority.Orange)
                                Notify(Indent(1) & Me.Tags(TagNames(intLoop)), Priority.Blue)
                                Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                            End If
                            If CurrentFileBeingProcessed <> "" Then
                                AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'x' merged with: '" & Values(intLoop) & "'.")
                            End If
                        Else
                            Tags.Add(TagNames(intLoop), Values(intLoop))
                        End If
                    ' Repeated page tags are merged like x.
                    Case = "page"
                        If Tags.ContainsKey(TagNames(intLoop)) Then
                            If EngineConfig.VerboseBookProcessing Then
                                Notify("System Trait: " & FullName, Priority.Red)
                                Notify(Indent(1) & "Alert: Duplicate Tag:", Priority.Orange)
                                Notify(Indent(1) & TagNames(intLoop), Priority.Blue)
                                Notify(Indent(1) & "Merging Existing Value:", Priority.Orange)
                                Notify(Indent(1) & Me.Tags(TagNames(intLoop)), Priority.None)
                                Notify(Indent(1) & "with:", Priority.Orange)
                                Notify(Indent(1) & Values(intLoop), Priority.None)
                            End If
                            InsertListIntoList(Values(intLoop), Me.Tags(TagNames(intLoop)))
                            If EngineConfig.VerboseBookProcessing Then
                                Notify(Indent(1) & "New Value:", Priority.Orange)
                                Notify(Indent(1) & Me.Tags(TagNames(intLoop)), Priority.Blue)
                                Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                            End If
                            If CurrentFileBeingProcessed <> "" Then
                                AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'Page' merged with: '" & Values(intLoop) & "'.")
                            End If
                        Else
                            Tags.Add(TagNames(intLoop), Values(intLoop))
                        End If

                    ' When book tracking is off, the stored log is dropped rather than loaded.
                    ' Rebuilding starts from a new dictionary, so any duplicate-tag entries logged
                    ' earlier in this same pass are discarded when this tag comes after them.
                    Case = "touchlist"
                        If EngineConfig.TrackBookTouches Then
                            TouchList = New Dictionary(Of String, Collection)
                            Dim Records() As String = ParseArray(Values(intLoop), ",", ParserMatch.Braces)
                            Dim intLoop2 As Integer
                            For intLoop2 = 1 To UBound(Records)
                                Dim Record As String = Records(intLoop2)
                                If Record.Trim <> "" Then
                                    RemoveBraces(Record)
                                    ' After the outer braces are stripped, a record such as
                                    ' {file},{entry} splits into indexes 1 and 2. That is why
                                    ' UBound must be exactly 2 and why other records are ignored.
                                    Dim Items() As String = ParseArray(Record, ",", ParserMatch.Braces)
                                    If UBound(Items) = 2 Then
                                        RemoveBraces(Items(1))
                                        RemoveBraces(Items(2))
                                        AddTouchListEntry(Items(1), Items(2))
                                    End If
                                End If
                            Next
                        End If


                    ' Any other repeated tag is replaced, so the last value in the list wins, and
                    ' the replacement is logged against the file.
                    Case Else
                        If Tags.ContainsKey(TagNames(intLoop)) Then
                            If EngineConfig.VerboseBookProcessing Then
                                Notify("System Trait: " & FullName, Priority.Red)
                                Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                                Notify(Indent(1) & TagNames(intLoop), Priority.Blue)
                                Notify(Indent(1) & "Replacing Value:", Priority.Red)
                                Notify(Indent(1) & Me.Tags(TagNames(intLoop)), Priority.None)
                                Notify(Indent(1) & "with:", Priority.Red)
                                Notify(Indent(1) & Values(intLoop), Priority.None)
                                Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                            End If
                            Me.Tags(TagNames(intLoop)) = Values(intLoop)
                            If CurrentFileBeingProcessed <> "" Then
                                AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} '" & TagNames(intLoop) & "' replaced with: '" & Values(intLoop) & "'.")
                            End If
                        Else
                            Tags.Add(TagNames(intLoop), Values(intLoop))
                        End If
                End Select
            End If
        Next
        ' Spells with no type tag get "IQ/H". The value goes in through the TagItem setter, so the
        ' key is lowercased.
        If ItemType = ItemListTraitType.Spells Then
            If TagItem("type") = "" Then
                TagItem("type") = "IQ/H"
            End If
        End If
        ' The display cost and weight are derived from this object, so they are computed only
        ' after every tag has been read. Weight is computed only for weapons.
        ListDisplayCost = ReturnListDisplayCost(Me)
        If ItemType = ItemListTraitType.Weapons Then
            ListDisplayWeight = ReturnListDisplayWeight(Me)
        End If

    End Sub

    ''' <summary>
    ''' Reads this trait's tag text straight from the owner's fast file. It uses the FilePos and
    ''' TagListLength recorded while writing it: the line the tag list starts on and its number of
    ''' lines.
    ''' </summary>
    Public Function ReturnFastFileTagList() As String
        Return String.Join(vbLf, System.IO.File.ReadLines(Me.Owner.FastFile).Skip(CInt(Me.FilePos)).Take(Me.TagListLength))
    End Function
    ''' <summary>
    ''' Tags and TouchList must exist before any other member is used, so construction runs a full
    ''' initialization.
    ''' </summary>
    Public Sub New()
        InitializeData()
    End Sub
    Public Sub Clear()
        InitializeData()
    End Sub
    ''' <summary>
    ''' A partial reset: identity, owner, type, touch log and symbol names survive.
    ''' </summary>
    Public Sub ClearTagData()
        InitializeData(True)
    End Sub
    ''' <summary>
    ''' Only the tag dictionary is replaced; Name, NameExt and Category remain.
    ''' </summary>
    Public Sub ClearTagItems()
        Tags = New Dictionary(Of String, String)
    End Sub
    ''' <summary>
    ''' A full reset also clears ItemType, IDKey, Flag, the owner, the touch log and SymbolNames.
    ''' Mods, FilePos and TagListLength are not touched in either mode.
    ''' </summary>
    Public Sub InitializeData(Optional ByVal TagDataOnly As Boolean = False)
        If Not TagDataOnly Then
            ItemType = ItemListTraitType.Nil
            IDKey = 0
            Flag = 0
            MyOwner = Nothing
            TouchList = New Dictionary(Of String, Collection)
            SymbolNames = New Collection
        End If
        Name = ""
        NameExt = ""
        Category = ""
        DisplayString = ""
        DisplayStringShort = ""
        ListDisplayCost = ""
        ListDisplayWeight = ""
        Tags = New Dictionary(Of String, String)

    End Sub
    ''' <summary>
    ''' The target is fully cleared first, so it loses its own owner, IDKey and touch log. Tags are
    ''' copied through the TagItem setter, which trims values and lowercases keys. IDKey, Flag,
    ''' Owner, TouchList, SymbolNames and Mods are not copied.
    ''' </summary>
    Public Sub CopyTo(ByVal TargetItem As SystemTrait)
        TargetItem.Clear()
        TargetItem.ItemType = ItemType
        TargetItem.Name = Name
        TargetItem.NameExt = NameExt
        TargetItem.Category = Category
        TargetItem.DisplayString = DisplayString
        TargetItem.DisplayStringShort = DisplayStringShort
        TargetItem.ListDisplayCost = ListDisplayCost
        TargetItem.ListDisplayWeight = ListDisplayWeight
        For Each S In Tags
            TargetItem.TagItem(S.Key) = S.Value
        Next
    End Sub
    ''' <summary>
    ''' Returns the tag keys, each keyed by itself. Name, NameExt and Category are not included.
    ''' </summary>
    Public Function AllActiveTags() As Collection
        Dim resultCollection As New Collection
        For Each S In Tags
            resultCollection.Add(S.Key, S.Key)
        Next
        Return resultCollection
    End Function
    Public Sub Calculate()


    End Sub
    ''' <summary>
    ''' The key is lowercased before removal. Built-in names are not in Tags, so they are
    ''' unaffected, and a missing tag is a no-op.
    ''' </summary>
    Public Sub DeleteTag(ByVal Tag As String)

        Dim lTag As String = Tag.ToLower
        Select Case lTag
            Case Else
                If Tags.ContainsKey(lTag) Then
                    Tags.Remove(lTag)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Does nothing and returns False when FilePos is above zero. Otherwise it returns False when
    ''' name or nameext was requested. Those two are refused, but every other tag in the segment is
    ''' still processed.
    ''' </summary>
    Public Function TagListSegmentInsert(ByVal TagListSegment As String, ByRef OldTagListSegment As String) As Boolean
        If FilePos > 0 Then Return False
        Dim intLoop As Integer
        Dim Tags(0) As String
        Dim Values(0) As String
        ReturnTagItems(TagListSegment, Tags, Values)
        ' Sized to match Tags, with index 0 unused. Refused tags keep Nothing here and appear as
        ' "name()" in the returned segment.
        Dim OldValues(UBound(Tags)) As String
        Dim bReturnValue As Boolean = True
        For intLoop = 1 To UBound(Tags)
            Dim lTag As String = LCase(Tags(intLoop))
            Select Case lTag
                Case = "name", "nameext"
                    Notify("Request to insert into Name or NameExt of item '" & FullName & "' refused.", Priority.None)
                    bReturnValue = False
                ' Values for initmods are inserted with "|" as the separator; every other tag uses
                ' the default separator of InsertItemIntoList.
                Case = "initmods"
                    Dim tempstring As String = TagItem(Tags(intLoop))
                    OldValues(intLoop) = tempstring
                    InsertItemIntoListAlt(Values(intLoop), tempstring, "|")
                    TagItem(Tags(intLoop)) = tempstring
                Case Else
                    Dim tempstring As String = TagItem(Tags(intLoop))
                    OldValues(intLoop) = tempstring
                    InsertItemIntoList(Values(intLoop), tempstring)
                    TagItem(Tags(intLoop)) = tempstring
            End Select
        Next
        ' Rebuilds the earlier values in tag(value) form, in request order. Inserting cat(Melee)
        ' into an existing cat "Combat" returns "cat(Combat)", which can be fed back to restore
        ' the old state.
        OldTagListSegment = ""
        For intLoop = 1 To UBound(Tags)
            If OldTagListSegment = "" Then
                OldTagListSegment = Tags(intLoop) & "(" & OldValues(intLoop) & ")"
            Else
                OldTagListSegment &= "," & Tags(intLoop) & "(" & OldValues(intLoop) & ")"
            End If
        Next
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Mirrors TagListSegmentInsert but overwrites each tag outright. The same FilePos and name or
    ''' nameext refusals apply, and the earlier values are returned as a segment.
    ''' </summary>
    Public Function TagListSegmentReplace(ByVal TagListSegment As String, ByRef OldTagListSegment As String) As Boolean
        If FilePos > 0 Then Return False
        Dim intLoop As Integer
        Dim Tags(0) As String
        Dim Values(0) As String
        ReturnTagItems(TagListSegment, Tags, Values)
        Dim OldValues(UBound(Tags)) As String
        Dim bReturnValue As Boolean = True
        For intLoop = 1 To UBound(Tags)
            Dim lTag As String = LCase(Tags(intLoop))
            Select Case lTag
                Case = "name", "nameext"
                    Notify("Request to replace Name or NameExt of item '" & FullName & "' refused.", Priority.None)
                    bReturnValue = False
                Case Else
                    OldValues(intLoop) = TagItem(Tags(intLoop))
                    ' The value goes through the TagItem setter, so it is trimmed, and computed
                    ' names such as fullname are ignored there.
                    TagItem(Tags(intLoop)) = Values(intLoop)
            End Select
        Next
        OldTagListSegment = ""
        For intLoop = 1 To UBound(Tags)
            If OldTagListSegment = "" Then
                OldTagListSegment = Tags(intLoop) & "(" & OldValues(intLoop) & ")"
            Else
                OldTagListSegment &= "," & Tags(intLoop) & "(" & OldValues(intLoop) & ")"
            End If
        Next
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Does nothing unless book tracking is on. Each entry is its own Collection key, and
    ''' Collection keys ignore case, so the same text is logged at most once per file.
    ''' </summary>
    Public Sub AddTouchListEntry(ByVal FileName As String, ByVal Entry As String)
        If EngineConfig.TrackBookTouches Then
            If TouchList.ContainsKey(FileName) Then
                If TouchList(FileName).Contains(Entry) = False Then
                    TouchList(FileName).Add(Entry, Entry)
                End If
            Else
                TouchList.Add(FileName, New Collection)
                TouchList(FileName).Add(Entry, Entry)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an RTF fragment with one paragraph per file and one indented paragraph per entry.
    ''' Backslashes in file names are doubled so RTF shows them literally. Entries go in unescaped
    ''' because they already carry RTF codes such as \b\cf2.
    ''' </summary>
    Public Function TouchOutputRTF() As String
        Dim resultString As New StringBuilder(256)
        If TouchList.Count > 0 Then
            For Each KV In TouchList
                Dim FileName As String = KV.Key
                ReplaceAll(FileName, "\", "\\")
                resultString.Append("\par {\f1\cf5 " & FileName & "}")
                Dim ListEntries As Collection = KV.Value
                For Each LogEntry As String In ListEntries
                    resultString.Append("\par {\f1\cf0    " & LogEntry & "}")
                Next
            Next
        Else
            resultString.Append("{\f1\b\cf1    None. }")
        End If

        Return resultString.ToString
    End Function

    ''' <summary>
    ''' Skills and spells show their type tag, weapons show cost and weight, and every other type
    ''' shows only cost, each appended to DisplayName.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = DisplayName
        Select Case ItemType
            Case ItemListTraitType.Skills, ItemListTraitType.Spells
                result &= ", Type " & TagItem("type")
            Case ItemListTraitType.Weapons
                result &= ", Cost " & ListDisplayCost & ", Weight " & ListDisplayWeight
            Case Else
                result &= ", Cost " & ListDisplayCost
        End Select
        Return result
    End Function

End Class
