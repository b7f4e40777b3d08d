' Holds one modifier: its name, extension and group, a lowercased tag dictionary, named variables,
' nested child modifiers and a per-file touch list of notes. Tag data enters through NewTagList,
' NewTagDictionary, TagItem or XMLRead, and leaves through TagList, the tag dictionary properties
' and XMLWrite. Calculate turns the cost and level tags into premodsvalue, then CalcModifiers
' folds each child's own calculated value into value, and valuenum keeps the bare number. After
' that, the bonuses and conditionals on the owning character whose owner key matches this IDKey
' are recalculated. Captions and level names are rebuilt from the tags each time they are read,
' and several paths walk the Owner chain upward until they reach a GCACharacter.
<Serializable()> Partial Public Class GCAModifier
    Implements ITaggedObject, ICollectibleObject, IModifiableObject
    ''' <summary>
    ''' Keyed by file name; each Collection holds distinct entry strings, each keyed by its own
    ''' text. Entries are only added while EngineConfig.TrackBookTouches is on.
    ''' </summary>
    Private TouchList As New Dictionary(Of String, Collection)
    ''' <summary>
    ''' Variable objects keyed by their CollectionKey; VarBuilder keeps the first variable of a name
    ''' and reports later duplicates.
    ''' </summary>
    Public Vars As Collection
    ''' <summary>
    ''' Backing field for Owner and OwnerObject; RootOwnerChar, RootOwnerTrait and the update
    ''' routines walk upward from here through each object's Owner.
    ''' </summary>
    Private MyOwner As Object
    ''' <summary>
    ''' The TagItem setter lowercases keys before storing them, while NewTagList and
    ''' NewTagDictionary store keys exactly as given.
    ''' </summary>
    Private Tags As Dictionary(Of String, String)
    ''' <summary>
    ''' Set by Calculate when the cost has no second slash-separated step; LevelName then returns an
    ''' empty string when no level names are defined.
    ''' </summary>
    Private OneCost As Boolean
    ''' <summary>
    ''' Kept in step with pIDKey by the IDKey setter, so child collections can key modifiers by it.
    ''' </summary>
    Private pCollectionKey As String = ""
    Private pIDKey As Long = 0

    ''' <summary>
    ''' Child modifiers, read with 1-based indexes throughout this class; CalcModifiers folds their
    ''' values into this modifier's value.
    ''' </summary>
    Public Property Mods As MultiSortedModCollection Implements IModifiableObject.Mods

    Public Property Name As String = ""
    Public Property NameExt As String = ""

    ''' <summary>
    ''' Setting the key also rebuilds the collection key, e.g. 42 gives "k42"; the default 0 gives
    ''' an empty key until a value is assigned.
    ''' </summary>
    Public Property IDKey As Long Implements ICollectibleObject.IDKey, IModifiableObject.IDKey
        Get
            Return pIDKey
        End Get
        Set(ByVal value As Long)
            pIDKey = value
            pCollectionKey = "k" & pIDKey
        End Set
    End Property

    Public ReadOnly Property CollectionKey As String Implements IModifiableObject.CollectionKey
        Get
            Return pCollectionKey
        End Get
    End Property

    ''' <summary>
    ''' Group and full name lowercased and joined with no separator, e.g. Group "Enh" and Name
    ''' "Reach" give "enhreach".
    ''' </summary>
    Public ReadOnly Property SysCollectionKey As String
        Get
            Return LCase(Group) & LCase(FullName)
        End Get
    End Property

    Public Property Group As String = ""
    Public Property Flag As Integer = 0

    ''' <summary>
    ''' Untyped, because the owner may be a character, library, trait or another modifier; callers
    ''' test it with TypeOf and read its Owner late-bound.
    ''' </summary>
    Public Property Owner As Object
        Get
            Return MyOwner
        End Get
        Set(ByVal value As Object)
            MyOwner = value
        End Set
    End Property

    Public ReadOnly Property OwnerObject As Object Implements IModifiableObject.OwnerObject
        Get
            Return MyOwner
        End Get
    End Property

    ''' <summary>
    ''' Example: Name "Area Effect" with NameExt "Limited" gives "Area Effect, Limited"; an empty
    ''' NameExt leaves just the name.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Dim Result As String = Name
            If NameExt <> "" Then
                Result = Result & ", " & NameExt
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' The tech level sits between name and extension: Name "Laser", tl "9", NameExt "Pulse" gives
    ''' "Laser/TL9, Pulse".
    ''' </summary>
    Public ReadOnly Property FullNameTL As String Implements IModifiableObject.FullNameTL
        Get
            Dim Result As String = Name
            Dim TechLevel As String = TagItem("tl")
            If TechLevel <> "" Then
                Result = Result & "/TL" & TechLevel
            End If
            If NameExt <> "" Then
                Result = Result & ", " & NameExt
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Same as FullName but puts the extension in parentheses: "Area Effect (Limited)".
    ''' </summary>
    Public ReadOnly Property FullNameOldStyle As String
        Get
            Dim Result As String = Name
            If NameExt <> "" Then
                Result = Result & " (" & NameExt & ")"
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Appends each child's CaptionExpanded in parentheses, joined by "; ", so nested modifiers
    ''' expand recursively. With IncludeValue, this modifier's premodsvalue comes first inside the
    ''' parentheses.
    ''' </summary>
    Public ReadOnly Property FullNameExpanded(Optional ByVal IncludeValue As Boolean = False) As String
        Get
            Dim Result As String = FullName
            If Mods.Count > 0 Then
                Result &= " ("
                If IncludeValue Then
                    Result = Result & TagItem("premodsvalue") & "; "
                End If
                For x As Integer = 1 To Mods.Count
                    If x = 1 Then
                        Result &= Mods(x).CaptionExpanded(IncludeValue)
                    Else
                        Result = Result & "; " & Mods(x).CaptionExpanded(IncludeValue)
                    End If
                Next
                Result &= ")"
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' BaseCaption, optionally followed by ", " and the current value tag.
    ''' </summary>
    Public ReadOnly Property Caption(Optional ByVal IncludeValue As Boolean = False) As String
        Get
            Dim Result As String = BaseCaption
            If IncludeValue Then
                Result = Result & ", " & TagItem("value")
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Like FullNameExpanded, but built on BaseCaption and followed by this modifier's final value
    ''' when IncludeValue is set, e.g. "Reach, 2 (+10%; Limited, -20%), +0%".
    ''' </summary>
    Public ReadOnly Property CaptionExpanded(Optional ByVal IncludeValue As Boolean = False) As String
        Get
            Dim Base As String = BaseCaption
            Dim Result As String = Base
            If Mods.Count > 0 Then
                Result &= " ("
                If IncludeValue Then
                    Result = Result & TagItem("premodsvalue") & "; "
                End If
                For x As Integer = 1 To Mods.Count
                    If x = 1 Then
                        Result &= Mods(x).CaptionExpanded(IncludeValue)
                    Else
                        Result = Result & "; " & Mods(x).CaptionExpanded(IncludeValue)
                    End If
                Next
                Result &= ")"
            End If
            If IncludeValue Then
                Result = Result & ", " & TagItem("value")
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' For a library-owned modifier, shortname and #format are skipped and the full name plus level
    ''' caption is returned; otherwise shortname, when set, replaces the full name.
    ''' </summary>
    Public ReadOnly Property BaseCaption As String
        Get
            Dim Result, Extra As String
            If TypeOf Owner Is GCALibrary Then
                Result = FullName
                Extra = LevelCaption()
                If Extra <> "" Then
                    Result = Result & ", " & Extra
                End If
                Return Result
            End If
            Extra = TagItem("shortname")
            If Extra = "" Then
                Result = FullName
            Else
                Result = Extra
            End If
            ' A "#format" prefix (any case) makes the caption a text formula: Mid from position 8
            ' drops the seven prefix characters, the rest is solved against this modifier, and no
            ' level caption is appended.
            If Result.ToLower.StartsWith("#format") Then
                Extra = Mid(Result, 8)
                Result = TextFunctionSolver(Extra, Me)
                RemoveQuotes(Result)
                RemoveBraces(Result)
                Return Result
            End If
            Extra = LevelCaption()
            If Extra <> "" Then
                Result = Result & ", " & Extra
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' A displaynameformula (also reachable as "reskin") is solved against this modifier, but is
    ''' ignored for library-owned modifiers, which always get BaseDisplayName.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            Dim Formula As String = ""
            Formula = TagItem("displaynameformula")
            If Formula <> "" Then
                If TypeOf Owner Is GCALibrary Then
                    Return BaseDisplayName()
                End If
                Return TextFunctionSolver(Formula, Me)
            End If
            Return BaseDisplayName()
        End Get
    End Property

    ''' <summary>
    ''' Builds the expanded name with values, then adds the level name in parentheses, e.g. "Reach
    ''' (+10%) (Level 2)".
    ''' </summary>
    Public Function BaseDisplayName() As String
        Dim Result As String = ""
        Dim LevelText As String = ""
        Result = FullNameExpanded(True)
        LevelText = LevelName()
        If LevelText <> "" Then
            Result = Result & " (" & LevelText & ")"
        ElseIf Val(TagItem("level")) = 0 Then
            Result &= " (none)"
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Classifies the value tag: "-20%" gives "%-", "+10%" gives "%+", "*2", "x2" and "/2" give
    ''' "**", "-3" gives "--", and anything else, including an empty value, gives "++". The percent
    ''' test comes first, so "*50%" counts as "%+".
    ''' </summary>
    Public ReadOnly Property ValueType As String
        Get
            Dim CurrentValue As String = TagItem("value")
            Dim Result As String
            If Right(CurrentValue, 1) = "%" Then
                If Left(CurrentValue, 1) = "-" Then
                    Result = "%-"
                Else
                    Result = "%+"
                End If
            ElseIf Left(CurrentValue, 1) = "*" Or Left(CurrentValue, 1) = "x" Or Left(CurrentValue, 1) = "/" Then
                Result = "**"
            ElseIf Left(CurrentValue, 1) = "-" Then
                Result = "--"
            Else
                Result = "++"
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Tag names are matched case-insensitively. The five calculated names are built on demand,
    ''' name, nameext, group and fullname come from the properties, and any other key is looked up
    ''' in Tags, returning "" when absent.
    ''' </summary>
    Public Property TagItem(ByVal Tag As String) As String Implements ITaggedObject.TagItem, IModifiableObject.TagItem
        Get
            Dim Result As String
            Dim LowerTag As String = Tag.ToLower
            Select Case LowerTag
                Case "name"
                    Return Name
                Case "nameext"
                    Return NameExt
                Case "group"
                    Return Group
                Case "fullname"
                    Return FullName
                Case "levelname"
                    Result = LevelName()
                Case "caption"
                    Result = Caption(False)
                Case "levelcaption", "shortlevelname"
                    Result = LevelCaption()
                Case "displayname"
                    Result = DisplayName
                Case "basedisplayname"
                    Result = BaseDisplayName()
                Case Else
                    ' "reskin" is an alias for the stored displaynameformula tag, both when
                    ' reading and when writing.
                    If LowerTag = "reskin" Then LowerTag = "displaynameformula"
                    If Tags.ContainsKey(LowerTag) Then
                        Return Tags(LowerTag)
                    End If
                    Return ""
            End Select
            Return Result
        End Get
        Set(ByVal value As String)
            ' Nothing becomes "", values are trimmed, and writes to calculated tags are silently
            ' dropped. Every other key is stored lowercased, adding it or overwriting an existing
            ' entry.
            If value Is Nothing Then value = ""
            Dim Trimmed As String
            Dim LowerTag As String = Tag.ToLower
            Trimmed = value.Trim
            Select Case LowerTag
                Case "name"
                    Name = Trimmed
                Case "nameext"
                    NameExt = Trimmed
                Case "group"
                    Group = Trimmed
                Case "levelname", "caption", "levelcaption", "shortlevelname", "displayname", "basedisplayname"
                    'calculated values cannot be set
                Case Else
                    If LowerTag = "reskin" Then LowerTag = "displaynameformula"
                    If Tags.ContainsKey(LowerTag) Then
                        Tags(LowerTag) = Trimmed
                    Else
                        Tags.Add(LowerTag, Trimmed)
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Serializes to the tag-list text form, each entry led by a comma, e.g.
    ''' ",name(Reach),cost(+10%/+20%),vars(a=1, b=2)". Name is always written; nameext and group
    ''' only when not blank.
    ''' </summary>
    Public ReadOnly Property TagList As String
        Get
            Dim Builder As New System.Text.StringBuilder(128)
            Builder.Append(",name(" & Name & ")")
            If Not String.IsNullOrWhiteSpace(NameExt) Then
                Builder.Append(",nameext(" & NameExt & ")")
            End If
            If Not String.IsNullOrWhiteSpace(Group) Then
                Builder.Append(",group(" & Group & ")")
            End If
            For Each Tag As KeyValuePair(Of String, String) In Tags
                Builder.Append("," & Tag.Key & "(" & Tag.Value & ")")
            Next
            If Vars.Count > 0 Then
                Dim VarText As String = ""
                For Each var As Variable In Vars
                    If VarText = "" Then
                        VarText = var.Name & "=" & var.Value
                    Else
                        VarText = VarText & ", " & var.Name & "=" & var.Value
                    End If
                Next
                Builder.Append(",vars(" & VarText & ")")
            End If
            If TouchList.Count > 0 Then
                Builder.Append(",touchlist(")
                ' Each touch entry is written as "{{file},{entry}}," so NewTagList's touchlist
                ' case can split it back into the file and entry pair.
                For Each FileGroup As KeyValuePair(Of String, Collection) In TouchList
                    Dim FileName As String = FileGroup.Key
                    Dim Entries As Collection = FileGroup.Value
                    For Each Entry As String In Entries
                        Builder.Append("{{" & FileName & "},{" & Entry & "}},")
                    Next
                Next
                Builder.Append(")")
            End If
            Return Builder.ToString
        End Get
    End Property

    ''' <summary>
    ''' Produces tag-list text without calculated results or touch data, so a saved definition
    ''' carries its cost and level rules but not the values Calculate regenerates.
    ''' </summary>
    Public Function TagListForSavingAsSystemItem(Optional ByVal IncludeNameAsTag As Boolean = False) As String
        Dim Builder As New System.Text.StringBuilder(128)
        If IncludeNameAsTag Then
            Builder.Append(",name(" & Name & ")")
            If Not String.IsNullOrWhiteSpace(NameExt) Then
                Builder.Append(",nameext(" & NameExt & ")")
            End If
        End If
        If Not String.IsNullOrWhiteSpace(Group) Then
            Builder.Append(",group(" & Group & ")")
        End If
        For Each Tag As KeyValuePair(Of String, String) In Tags
            Dim Key As String = Tag.Key.ToLower
            ' Keys beginning with "value", plus premodsvalue, are left out; Calculate rebuilds
            ' them from cost and level.
            If Not (Key.StartsWith("value") OrElse Key = "premodsvalue" OrElse Key = "valuenum") Then
                Builder.Append("," & Tag.Key & "(" & Tag.Value & ")")
            End If
        Next
        If Vars.Count > 0 Then
            Dim VarText As String = ""
            For Each var As Variable In Vars
                If VarText = "" Then
                    VarText = var.Name & "=" & var.Value
                Else
                    VarText = VarText & ", " & var.Name & "=" & var.Value
                End If
            Next
            Builder.Append(",vars(" & VarText & ")")
        End If
        Return Builder.ToString
    End Function

    ''' <summary>
    ''' A fresh copy of the stored tags only, so changing the returned dictionary leaves this object
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property TagDictionary As Dictionary(Of String, String)
        Get
            Dim Result As New Dictionary(Of String, String)
            For Each Tag As KeyValuePair(Of String, String) In Tags
                Result.Add(Tag.Key, Tag.Value)
            Next
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Adds name always, nameext and group only when not blank, then all stored tags and a "vars"
    ''' entry in "name=value, ..." form.
    ''' </summary>
    Public ReadOnly Property TagDictionaryExpanded As Dictionary(Of String, String) Implements ITaggedObject.TagDictionaryExpanded
        Get
            Dim Result As New Dictionary(Of String, String)
            Result.Add("name", Name)
            If Not String.IsNullOrWhiteSpace(NameExt) Then
                Result.Add("nameext", NameExt)
            End If
            If Not String.IsNullOrWhiteSpace(Group) Then
                Result.Add("group", Group)
            End If
            For Each Tag As KeyValuePair(Of String, String) In Tags
                Result.Add(Tag.Key, Tag.Value)
            Next
            If Vars.Count > 0 Then
                Dim VarText As String = ""
                For Each var As Variable In Vars
                    If VarText = "" Then
                        VarText = var.Name & "=" & var.Value
                    Else
                        VarText = VarText & ", " & var.Name & "=" & var.Value
                    End If
                Next
                Result.Add("vars", VarText)
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Unlike TagDictionaryExpanded, name, nameext and group are always present, even when empty;
    ''' XMLWrite relies on this copy.
    ''' </summary>
    Public ReadOnly Property TagDictionaryDeep As Dictionary(Of String, String)
        Get
            Dim Result As New Dictionary(Of String, String)
            For Each Tag As KeyValuePair(Of String, String) In Tags
                Result.Add(Tag.Key, Tag.Value)
            Next
            Result.Add("name", Name)
            Result.Add("nameext", NameExt)
            Result.Add("group", Group)
            If Vars.Count > 0 Then
                Dim VarText As String = ""
                For Each var As Variable In Vars
                    If VarText = "" Then
                        VarText = var.Name & "=" & var.Value
                    Else
                        VarText = VarText & ", " & var.Name & "=" & var.Value
                    End If
                Next
                Result.Add("vars", VarText)
            End If
            Return Result
        End Get
    End Property

    Public ReadOnly Property DuplicateTagsDeep As Dictionary(Of String, String)
        Get
            Return TagDictionaryDeep
        End Get
    End Property

    ''' <summary>
    ''' A new modifier starts with empty collections, no owner and key 0.
    ''' </summary>
    Public Sub New()
        InitializeData()
    End Sub

    ''' <summary>
    ''' With TagDataOnly set, the child mods, owner, IDKey and touch list survive, while tags, vars,
    ''' name, extension, group, flag and OneCost are reset; this lets tag reloads keep the
    ''' modifier's place and history.
    ''' </summary>
    Private Sub InitializeData(Optional ByVal TagDataOnly As Boolean = False)
        If TagDataOnly = False Then
            mods = New MultiSortedModCollection
            MyOwner = Nothing
            IDKey = 0
            TouchList = New Dictionary(Of String, Collection)
        End If
        Tags = New Dictionary(Of String, String)
        Vars = New Collection

        Name = ""
        NameExt = ""
        Group = ""
        Flag = 0
        OneCost = False
    End Sub


    ''' <summary>
    ''' Deep-copies child modifiers recursively, tags and variables, but shares the owner reference
    ''' and IDKey, so the copy has the same CollectionKey as the source. The touch list is not
    ''' copied.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As GCAModifier)
        Target.Owner = Owner
        Target.IDKey = Me.IDKey
        Target.mods = New MultiSortedModCollection
        For Each mod1 As GCAModifier In mods
            Dim newmod As New GCAModifier
            ' Each child copy is reparented to Target so its own owner walks lead through the new
            ' copy rather than the source.
            mod1.CopyTo(newmod)
            newmod.Owner = Target
            Target.Mods.Add(newmod, newmod.CollectionKey)
        Next

        Target.Tags = New Dictionary(Of String, String)
        For Each Tag As KeyValuePair(Of String, String) In Tags
            Target.Tags.Add(Tag.Key, Tag.Value)
        Next
        Target.Name = Name
        Target.NameExt = NameExt
        Target.Group = Group
        Target.Flag = Flag
        Target.OneCost = OneCost

        Target.Vars = New Collection
        For Each var As Variable In Vars
            Dim newvar As New Variable
            var.CopyTo(newvar)
            Target.Vars.Add(newvar, newvar.CollectionKey)
        Next
    End Sub

    Public Sub Clear()
        InitializeData()
    End Sub

    Public Sub ClearTagData()
        InitializeData(True)
    End Sub

    ''' <summary>
    ''' Replaces tag data from a dictionary. Keys are compared exactly as given, so "Name" would
    ''' land in Tags rather than Name, and for ordinary keys the first occurrence is kept.
    ''' </summary>
    Public Sub NewTagDictionary(ByVal NewTagData As Dictionary(Of String, String))
        ClearTagData()
        For Each Tag As KeyValuePair(Of String, String) In NewTagData
            Dim NewTag, NewTagValue As String
            NewTag = Tag.Key
            NewTagValue = Tag.Value
            If String.IsNullOrWhiteSpace(newtag) = False Then
                Select Case NewTag
                    Case "name"
                        Name = NewTagValue
                    Case "nameext"
                        NameExt = NewTagValue
                    Case "group"
                        Group = NewTagValue
                    Case "vars"
                        VarBuilder(NewTagValue)
                    Case Else
                        If Tags.ContainsKey(NewTag) = False Then
                            Tags.Add(NewTag, NewTagValue)
                        End If
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds tag data from tag-list text, reading the parsed parallel arrays from index 1. A
    ''' later duplicate overrides an earlier one, with verbose notices and, when a file name is
    ''' given, a touch-list note.
    ''' </summary>
    Public Sub NewTagList(ByVal NewTagData As String, _
                          Optional ByVal CurrentFileBeingProcessed As String = "")
        ClearTagData()

        Dim Tag() As String = New String(0) {}
        Dim TagValue() As String = New String(0) {}
        ReturnTagItems(NewTagData, Tag, TagValue)
        For x As Integer = 1 To UBound(Tag)
            If String.IsNullOrWhiteSpace(Tag(x)) = False Then
                Select Case Tag(x)
                    Case "name"
                        ' ClearTagData emptied Name first, so a non-empty Name here means an
                        ' earlier name tag in this same list.
                        If Name <> "" AndAlso EngineConfig.VerboseBookProcessing Then
                            Notify("Modifier: " & FullName, Priority.Red)
                            Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                            Notify(Indent(1) & Tag(x), Priority.Blue)
                            Notify(Indent(1) & "Replacing Value:", Priority.Red)
                            Notify(Indent(1) & Name, Priority.None)
                            Notify(Indent(1) & "with:", Priority.Red)
                            Notify(Indent(1) & TagValue(x), Priority.None)
                            Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        If CurrentFileBeingProcessed <> "" AndAlso Name <> "" Then
                            AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'Name' replaced with: '" & TagValue(x) & "'.")
                        End If
                        Name = TagValue(x)
                    Case "nameext"
                        If NameExt <> "" AndAlso EngineConfig.VerboseBookProcessing Then
                            Notify("Modifier: " & FullName, Priority.Red)
                            Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                            Notify(Indent(1) & Tag(x), Priority.Blue)
                            Notify(Indent(1) & "Replacing Value:", Priority.Red)
                            Notify(Indent(1) & NameExt, Priority.None)
                            Notify(Indent(1) & "with:", Priority.Red)
                            Notify(Indent(1) & TagValue(x), Priority.None)
                            Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        If CurrentFileBeingProcessed <> "" AndAlso NameExt <> "" Then
                            AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'NameExt' replaced with: '" & TagValue(x) & "'.")
                        End If
                        NameExt = TagValue(x)
                    Case "group"
                        If Group <> "" AndAlso EngineConfig.VerboseBookProcessing Then
                            Notify("Modifier: " & FullName, Priority.Red)
                            Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                            Notify(Indent(1) & Tag(x), Priority.Blue)
                            Notify(Indent(1) & "Replacing Value:", Priority.Red)
                            Notify(Indent(1) & Group, Priority.None)
                            Notify(Indent(1) & "with:", Priority.Red)
                            Notify(Indent(1) & TagValue(x), Priority.None)
                            Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        If CurrentFileBeingProcessed <> "" AndAlso Group <> "" Then
                            AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} 'Group' replaced with: '" & TagValue(x) & "'.")
                        End If
                        Group = TagValue(x)
                    Case "vars"
                        VarBuilder(TagValue(x))
                    ' Restores touch data written by TagList, and only while tracking is on; it
                    ' discards any touch entries recorded earlier in this call.
                    Case "touchlist"
                        If EngineConfig.TrackBookTouches = True Then
                            TouchList = New Dictionary(Of String, Collection)
                            Dim TouchFiles() As String = ParseArray(TagValue(x), ",", ParserMatch.Braces)
                            For m As Integer = 1 To UBound(TouchFiles)
                                Dim SingleFileTouchList As String = TouchFiles(m)
                                If SingleFileTouchList.Trim <> "" Then
                                    RemoveBraces(SingleFileTouchList)
                                    Dim SubList() As String = ParseArray(SingleFileTouchList, ",", ParserMatch.Braces)
                                    ' Only items that split into exactly two parts, file and
                                    ' entry, are restored; anything else is dropped.
                                    If UBound(SubList) = 2 Then
                                        RemoveBraces(SubList(1))
                                        RemoveBraces(SubList(2))

                                        AddTouchListEntry(SubList(1), SubList(2))
                                    End If
                                End If
                            Next
                        End If
                    Case Else
                        ' Ordinary tags keep their key exactly as parsed. On a repeat the value is
                        ' replaced and the change is noted.
                        If Tags.ContainsKey(Tag(x)) = True Then
                            If EngineConfig.VerboseBookProcessing Then
                                Notify("Modifier: " & FullName, Priority.Red)
                                Notify(Indent(1) & "Warning: Duplicate Tag:", Priority.Red)
                                Notify(Indent(1) & Tag(x), Priority.Blue)
                                Notify(Indent(1) & "Replacing Value:", Priority.Red)
                                Notify(Indent(1) & Tags(Tag(x)), Priority.None)
                                Notify(Indent(1) & "with:", Priority.Red)
                                Notify(Indent(1) & TagValue(x), Priority.None)
                                Notify(Indent(1) & "Line: " & EngineConfig.ReadingLineNumber, Priority.Blue)
                            End If
                            Tags(Tag(x)) = TagValue(x)
                            If CurrentFileBeingProcessed <> "" Then
                                AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 DupeTag:} '" & Tag(x) & "' replaced with: '" & TagValue(x) & "'.")
                            End If
                        Else
                            Tags.Add(Tag(x), TagValue(x))
                        End If
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces Vars from text such as "a=1, b=2": each comma item is split on "=" into name and
    ''' value. A name already present is reported and skipped, so the first one wins.
    ''' </summary>
    Private Sub VarBuilder(ByVal VarList As String)
        Vars = New Collection
        Dim Varlets() As String = ParseArray(VarList, ",", ParserMatch.BracesParensQuotes)
        For x As Integer = 1 To UBound(Varlets)
            Dim NewVar As New Variable
            Dim VarItems() As String = ParseArray(Varlets(x), "=", ParserMatch.BracesParensQuotes)
            NewVar.Name = VarItems(1)
            NewVar.Value = VarItems(2)
            If Vars.Contains(NewVar.CollectionKey) Then
                Notify("Error creating variables from vars() tag data: " & VarList, Priority.Orange)
                Notify("Variable '" & NewVar.Name & "' was not created because there is already a variable of that name in use. Names must be unique (per trait/modifier).", Priority.Red)
            Else
                Vars.Add(NewVar, NewVar.CollectionKey)
            End If
        Next
    End Sub

#Region "Tag Access"

    ''' <summary>
    ''' Always -1.
    ''' </summary>
    Public ReadOnly Property ItemType As Integer
        'INACTIVE PROPERTY -- not used in this class.
        Get
            Return -1
        End Get
    End Property
    ''' <summary>
    ''' Short level labels come from "shortlevelnames" with the same syntax as "levelnames"; when
    ''' that tag is blank the full LevelName is returned instead.
    ''' </summary>
    Public Function LevelCaption() As String
        Dim f As New Parser
        Dim Captioned As String
        Dim Colon, LevelNum As Long
        Dim CaptionCount, x As Integer
        Captioned = TagItem("shortlevelnames").Trim
        If Captioned <> "" Then
            'Get the default
            Dim DefaultLevelName As String = "none"
            ' An optional bracketed first item sets the level-0 label: "[Off], Low, High" gives
            ' default "Off" and leaves "Low, High" to split. Surrounding quotes inside the
            ' brackets are removed.
            If Left(Captioned, 1) = "[" Then
                Colon = InStr(1, Captioned, ",")
                If Colon <> 0 Then
                    DefaultLevelName = Trim(Left(Captioned, Colon - 1))
                    Captioned = Trim(Mid(Captioned, Colon + 1))
                Else
                    DefaultLevelName = Captioned
                    Captioned = ""
                End If
                f.ParseWithMatching(DefaultLevelName, "[]", ParserMatch.QuotesParens)
                DefaultLevelName = f.Field(2).Trim
                If Left(DefaultLevelName, 1) = ControlChars.Quote Then
                    f.ParseWithMatching(DefaultLevelName, ControlChars.Quote, ParserMatch.Parens)
                    DefaultLevelName = f.Field(2).Trim
                End If
            End If

            'Break it up
            Dim CaptionArray() As String = New String(0) {}
            CaptionArray = ParseArray(Captioned, ",", ParserMatch.QuotesParens)
            CaptionCount = UBound(CaptionArray)
            For x = 1 To CaptionCount
                'Hack for special case
                If Left(CaptionArray(x), 1) = ChrW(34) Then
                    ' Quoted items have their quotes removed, so a label may contain commas when
                    ' written as "Low, slow".
                    f.ParseWithMatching(CaptionArray(x), ChrW(34), ParserMatch.Parens)
                    CaptionArray(x) = Trim(f.Field(2))
                End If
            Next
            ' Level 0 gives the default label. A level past the list reuses the last label with
            ' the excess, so "Low, High" at level 4 gives "High+2".
            LevelNum = Val(TagItem("level"))
            Select Case LevelNum
                Case 0
                    LevelCaption = DefaultLevelName
                Case Is > CaptionCount
                    LevelCaption = CaptionArray(CaptionCount) & "+" & LevelNum - CaptionCount
                Case Else
                    LevelCaption = CaptionArray(LevelNum)
            End Select
        Else
            LevelCaption = LevelName()
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Same rules as LevelCaption, reading "levelnames" and with no fallback.
    ''' </summary>
    Public Function LevelName() As String
        Dim f As New Parser
        Dim Captioned As String
        Dim Colon, LevelNum As Long
        Dim CaptionCount, x As Integer
        LevelName = ""
        Captioned = Trim(TagItem("levelnames"))
        If Captioned <> "" Then
            'Get the default
            Dim DefaultLevelName As String = "none"
            ' "[None], Small, Large" at level 0 gives "None"; without a bracketed item, level 0
            ' gives "none".
            If Left(Captioned, 1) = "[" Then
                Colon = InStr(1, Captioned, ",")
                If Colon <> 0 Then
                    DefaultLevelName = Trim(Left(Captioned, Colon - 1))
                    Captioned = Trim(Mid(Captioned, Colon + 1))
                Else
                    DefaultLevelName = Captioned
                    Captioned = ""
                End If
                f.ParseWithMatching(DefaultLevelName, "[]", ParserMatch.QuotesParens)
                DefaultLevelName = Trim(f.Field(2))
                If Left(DefaultLevelName, 1) = ControlChars.Quote Then
                    f.ParseWithMatching(DefaultLevelName, ControlChars.Quote, ParserMatch.Parens)
                    DefaultLevelName = Trim(f.Field(2))
                End If
            End If

            'Break it up
            Dim CaptionArray() As String = New String(0) {}
            CaptionArray = ParseArray(Captioned, ",", ParserMatch.QuotesParens)
            CaptionCount = UBound(CaptionArray)
            For x = 1 To CaptionCount
                'Hack for special case
                If Left(CaptionArray(x), 1) = ChrW(34) Then
                    f.ParseWithMatching(CaptionArray(x), ChrW(34), ParserMatch.Parens)
                    CaptionArray(x) = Trim(f.Field(2))
                End If
            Next
            LevelNum = Val(TagItem("level"))
            Select Case LevelNum
                Case 0
                    LevelName = DefaultLevelName
                Case Is > CaptionCount
                    LevelName = CaptionArray(CaptionCount) & "+" & LevelNum - CaptionCount
                Case Else
                    LevelName = CaptionArray(LevelNum)
            End Select
        Else 'no names at all:
            ' With no names defined, a leveled cost (one containing "/") gives "+N", e.g. level 3
            ' gives "+3". A single-step cost, or a cost without "/", gives "".
            LevelNum = Val(TagItem("level"))
            If OneCost Then
                Exit Function
            End If
            Dim cost As String = TagItem("cost")
            If InStr(cost, "/") > 0 Then
                LevelName = "+" & LevelNum
            End If
        End If
    End Function

#End Region

#Region "Modifier mass calculations"
    ''' <summary>
    ''' Folds child modifier values into this modifier's value through six tiers, 0 to 5. Each tier
    ''' adds its sums to the carried total, multiplies, applies percentages and rounds, and the
    ''' result carries into the next tier. With no children the value tag is left exactly as
    ''' Calculate set it.
    ''' </summary>
    Private Sub CalcModifiers()
        If Mods.Count = 0 Then Exit Sub 'Do not change value tag!
        Dim f As New Parser
        Dim char1 As GCACharacter
        char1 = RootOwnerChar()

        ' The sum and multiplier slots are Strings read through Val, so the base value text can be
        ' stored directly in slot 0.
        Dim sumz(5), multz(5), multpercentz(5) As String
        Dim sumpercentz(5), negpercentz(5) As Double
        Dim RoundUpFlag(5) As Boolean
        Dim z As Integer
        For z = 0 To 5
            sumz(z) = 0
            multz(z) = 1
            multpercentz(z) = 0
            RoundUpFlag(z) = True
        Next
        Dim doCF As Integer = 0
        Dim SumIsMultiplier As Integer = 0
        Dim CurrentValue As String = TagItem("value")
        'what is the sign?
        If Right(CurrentValue, 1) = "%" Then
            ' A trailing "%" is remembered in doCF and stripped, so only the number enters slot 0;
            ' it is re-appended at the end.
            doCF = -1
            CurrentValue = Left(CurrentValue, Len(CurrentValue) - 1)
        End If
        ' A leading "x" or "*" marks the result as a multiplier; the marker is dropped and
        ' restored as "*" when the result is written.
        Select Case Left(CurrentValue, 1)
            Case "x", "*"
                SumIsMultiplier = -1
                CurrentValue = Mid(CurrentValue, 2)
        End Select
        sumz(0) = CurrentValue

        'BEGIN MOD LOOP
        Dim cmod As GCAModifier
        Dim x As Integer
        For x = 1 To Mods.Count
            cmod = Mods(x)
            ' Each child is calculated first, recursively, so its value tag is current before
            ' being read.
            cmod.Calculate()
            Dim Tier As String = cmod.TagItem("tier")
            If Tier = "" Then Tier = "0"
            ' Tier 0 or blank goes to slot 3; tier -1 to slot 2, tier 2 to slot 5. Values outside
            ' -3 to 2 are clamped, so tier 7 uses slot 5.
            Dim SubGroup As Integer = 3 + Val(Tier)
            If SubGroup < 0 Then SubGroup = 0
            If SubGroup > 5 Then SubGroup = 5
            Dim Sign As String = Left(Trim(cmod.TagItem("value")), 1)
            ' A child with a blank value is treated as "+" and has "+" written into its own value
            ' tag.
            If Sign = "" Then
                sign = "+"
                cmod.TagItem("Value") = "+" & cmod.TagItem("value")
            End If
            Select Case Sign
                Case "+"
                    ' "+15%" adds 15 to both the combined and positive percent totals for the
                    ' tier; "+2" adds 2 to the tier's sum.
                    Dim ValueString = cmod.TagItem("value")
                    If Right(ValueString, 1) = "%" Then
                        ValueString = Left(ValueString, Len(ValueString) - 1)
                        multpercentz(SubGroup) = Val(multpercentz(SubGroup)) + Val(ValueString)
                        sumpercentz(SubGroup) = sumpercentz(SubGroup) + Val(ValueString)
                    Else
                        sumz(SubGroup) = Val(sumz(SubGroup)) + Val(ValueString)
                    End If
                Case "-"
                    ' Val keeps the minus, so "-20%" adds -20 to both the combined and negative
                    ' percent totals, and "-3" lowers the sum by 3.
                    Dim ValueString As String = cmod.TagItem("value")
                    If Right(cmod.TagItem("value"), 1) = "%" Then
                        ValueString = Left(ValueString, Len(ValueString) - 1)
                        multpercentz(SubGroup) = Val(multpercentz(SubGroup)) + Val(ValueString)
                        negpercentz(SubGroup) = negpercentz(SubGroup) + Val(ValueString)
                    Else
                        sumz(SubGroup) = Val(sumz(SubGroup)) + Val(ValueString)
                    End If
                ' "x2" multiplies the tier's factor by the solved 2, and "/4" divides it by 4; the
                ' text after the first character goes through Solver, so it may be a formula.
                Case "x", "*"
                    Dim ValueString As String = Mid(cmod.TagItem("value"), 2)
                    multz(SubGroup) = Val(multz(SubGroup)) * Solver(ValueString, Me)
                Case "/"
                    Dim ValueString As String = Mid(cmod.TagItem("value"), 2)
                    multz(SubGroup) = Val(multz(SubGroup)) / Solver(ValueString, Me)
            End Select
            ' Only "down" or "-1" switch the tier to round-down; every other value, including
            ' blank, rounds up. When several children share a tier, the last one decides.
            Select Case cmod.TagItem("round").Trim.ToLower
                Case "up", "yes", "1"
                    RoundUpFlag(SubGroup) = True
                Case "down", "-1"
                    RoundUpFlag(SubGroup) = False
                Case "no", "0", "none"
                    RoundUpFlag(SubGroup) = True
                Case Else
                    RoundUpFlag(SubGroup) = True
            End Select
        Next

        'RESULT
        Dim outer As Double = 0
        ' Example: value "+10%" with one tier-0 child "+50%". Slots 0 to 2 carry 10 unchanged;
        ' slot 3 computes 10 × 1 × 1.5 = 15; slots 4 and 5 carry 15, giving "+15%".
        Dim workingvalue As Double
        Dim i As Integer
        Dim myArray = New Double(5) {}

        For i = 0 To 5
            workingvalue = outer + Val(sumz(i))
            workingvalue = workingvalue * Val(multz(i))
            ' ModMultPercents applies positive and negative totals as separate factors rather than
            ' one sum. For +50% and -20%, the separate way gives ×1.5 × 0.8 = ×1.2, the combined
            ' way ×1.3. Either way, a negative total below ModMaxNegPercentLimit is raised to that
            ' limit before use.
            If char1.Settings.ModMultPercents Then
                myArray(i) = sumpercentz(i)
                myArray(i) = (myArray(i) + 100) / 100
                workingvalue = workingvalue * myArray(i)

                myArray(i) = negpercentz(i)
                If myArray(i) < EngineConfig.ModMaxNegPercentLimit Then _
                    myArray(i) = EngineConfig.ModMaxNegPercentLimit
                myArray(i) = (myArray(i) + 100) / 100

                workingvalue = workingvalue * myArray(i)
            Else
                myArray(i) = multpercentz(i)
                If myArray(i) < EngineConfig.ModMaxNegPercentLimit Then _
                    myArray(i) = EngineConfig.ModMaxNegPercentLimit
                myArray(i) = (myArray(i) + 100) / 100
                workingvalue = workingvalue * myArray(i)
            End If
            ' With roundmods "no", no tier rounds. Round-up takes the ceiling of a fractional
            ' value (2.1 gives 3, -2.5 gives -2). Round-down first rounds to four decimals, so
            ' 2.99999 becomes 3 before truncation.
            If LCase(TagItem("roundmods")) = "no" Then
                outer = workingvalue
            ElseIf RoundUpFlag(i) Then
                If Int(workingvalue) <> workingvalue Then
                    outer = Int(workingvalue) + 1
                Else
                    outer = Int(workingvalue)
                End If
            Else
                workingvalue = System.Math.Round(workingvalue, 4, MidpointRounding.AwayFromZero)
                outer = Int(workingvalue)
            End If
        Next i
        'PUT IT BACK TOGETHER
        Dim OutFormula As String = "" & outer
        Select Case SumIsMultiplier
            Case 0
                If OutFormula >= 0 Then OutFormula = "+" & OutFormula
            Case Else
                OutFormula = "*" & OutFormula
        End Select
        Select Case doCF
            Case 0
            Case Else
                OutFormula = OutFormula & "%"
        End Select

        TagItem("value") = OutFormula
    End Sub
    ''' <summary>
    ''' Calculates and then refreshes bonuses and conditionals.
    ''' </summary>
    Public Sub Calculate() Implements IModifiableObject.Calculate
        Calculate(False)
    End Sub
    ''' <summary>
    ''' Derives this modifier's value from its cost and level tags, applies the child modifiers, and
    ''' stores premodsvalue, value and valuenum. Bonuses and conditionals are refreshed unless
    ''' DoNotUpdateBonuses is set. OneCost is reset here and set again only when the cost has a
    ''' single step.
    ''' </summary>
    Public Sub Calculate(ByVal DoNotUpdateBonuses As Boolean)
        Dim f As New Parser
        Dim MasterFormula, MultFormula, BaseFormula As String
        Dim MasterArray As New Collection
        Dim DoCF As Integer = 0
        OneCost = False

        Dim cost As String = Me.TagItem("cost")
        Dim FormulaSign As String = Left(cost, 1)
        ' The first character of cost selects the style; a cost starting with any other character
        ' is treated as additive "+".
        If InStr(1, "*x/+-", FormulaSign) = 0 Then FormulaSign = "+"

        Dim DoDefault As Integer
        ' A non-blank forceformula makes the formula tag (or extrapolation) apply at every level,
        ' even when the cost lists a step for that level.
        If Trim(TagItem("forceformula")) <> "" Then
            DoDefault = -1 'do not auto-expand
        Else
            DoDefault = 0 'we can do things the easy way
        End If

        Dim extension As String = ""

        Dim LevelNum As Long = Val(TagItem("level"))

        Select Case FormulaSign
            ' Multiplier costs split on "/": "x2/x3" gives steps "x2" and "x3". When the second
            ' field lacks a leading "x" or "*", as in "x1/2", it is rejoined into the first step,
            ' giving one step "x1/2", a fraction rather than a level.
            Case "*", "x", "/"
                'this is a percent style modifier, so we should give reference data
                'First pull the separator
                f.ParseWithMatching(cost, "/", ParserMatch.Parens)
                'Now, we may not spin it:
                MultFormula = Trim(f.Field(1))
                MasterArray.Add(MultFormula)
                BaseFormula = ""
                For x As Integer = 2 To f.NumFields
                    extension = Trim(f.Field(x))
                    If x = 2 Then
                        Select Case Left(extension, 1)
                            Case "*", "x"
                                If BaseFormula = "" Then
                                    BaseFormula = extension
                                    MasterArray.Add(BaseFormula)
                                Else
                                    BaseFormula = BaseFormula & "/" & extension
                                    MasterArray.Add(BaseFormula)
                                End If
                            Case Else
                                MultFormula = MultFormula & "/" & extension
                                MasterArray.Remove(1)
                                MasterArray.Add(MultFormula)
                        End Select
                    Else
                        MasterArray.Add(extension)
                    End If
                Next x

            ' Additive costs split on "/" into one step per level: "+10%/+20%" gives steps "+10%"
            ' and "+20%", and the second step marks it as leveled.
            Case Else
                'Here we do the same thing, but we force-expand.  Unless forced by flag.
                f.ParseWithMatching(cost, "/", ParserMatch.Parens)
                MultFormula = Trim(f.Field(1))
                BaseFormula = ""
                If f.NumFields > 1 Then BaseFormula = Trim(f.Field(2))
                For x As Integer = 1 To f.NumFields
                    MasterArray.Add(Trim(f.Field(x)))
                Next x
        End Select

        'BEGIN EXPAND 
        Dim UpToNum As Long = Solver(TagItem("upto"), Me)
        ' Without a second step the cost is single, so the level is capped at 1. The level is then
        ' clamped to upto (when non-zero), raised to at least 0, and raised to downto (when
        ' non-zero), with each change written back to the level tag.
        If BaseFormula = "" Then
            OneCost = True
            UpToNum = 1
        End If
        If UpToNum <> 0 AndAlso LevelNum > UpToNum Then
            LevelNum = UpToNum
            TagItem("level") = CStr(LevelNum)
        End If
        If LevelNum < 0 Then
            LevelNum = 0
            TagItem("level") = CStr(0)
        End If
        Dim DownToNum As Long = Solver(TagItem("downto"), Me)
        If DownToNum <> 0 AndAlso LevelNum < DownToNum Then
            LevelNum = DownToNum
            TagItem("level") = CStr(LevelNum)
        End If


        ' The first step's suffix decides the output suffix: "%" sets mode 1, "CF" (any case) sets
        ' mode 2, and the suffix is trimmed from each step before Val.
        Select Case Right(MultFormula, 1)
            Case "%"
                DoCF = 1
            Case Else
                If UCase(Right(MultFormula, 2)) = "CF" Then DoCF = 2
        End Select
        Dim itemString As String
        Dim intValue, prevIntValue, resultValue As Double
        Select Case FormulaSign
            Case "+", "-" 'additive style
                'CALCULATE
                If (LevelNum > MasterArray.Count) OrElse (DoDefault = -1) Then
                    ' Past the listed steps, or when forced, the formula tag is used with %level
                    ' replaced by the level. Str puts a leading space before non-negative numbers.
                    ' Without a formula, the last step is extended linearly: "+10%/+20%" at level
                    ' 4 gives (4 − 2) × 10 + 20 = 40, so "+40%".
                    MasterFormula = LCase(TagItem("formula"))
                    If MasterFormula <> "" Then
                        ReplaceAll(MasterFormula, "%level", Str(LevelNum))
                        resultValue = Solver(MasterFormula, Me)
                    Else
                        Select Case DoCF
                            Case 1
                                intValue = Val(Left(MasterArray.Item(MasterArray.Count), Len(MasterArray.Item(MasterArray.Count)) - 1))
                            Case 2
                                intValue = Val(Left(MasterArray.Item(MasterArray.Count), Len(MasterArray.Item(MasterArray.Count)) - 2))
                            Case Else
                                intValue = Val(MasterArray.Item(MasterArray.Count))
                        End Select

                        If MasterArray.Count > 1 Then
                            Select Case DoCF
                                Case 1
                                    prevIntValue = Val(Left(MasterArray.Item(MasterArray.Count - 1), Len(MasterArray.Item(MasterArray.Count - 1)) - 1))
                                Case 2
                                    prevIntValue = Val(Left(MasterArray.Item(MasterArray.Count - 1), Len(MasterArray.Item(MasterArray.Count - 1)) - 2))
                                Case Else
                                    prevIntValue = Val(MasterArray.Item(MasterArray.Count - 1))
                            End Select
                            prevIntValue = intValue - prevIntValue
                        Else
                            prevIntValue = intValue
                        End If
                        resultValue = LevelNum - MasterArray.Count
                        resultValue = resultValue * prevIntValue
                        resultValue = resultValue + intValue
                    End If
                Else
                    ' Within the listed steps, level 0 gives 0 and level n gives step n with its
                    ' suffix trimmed: "+10%/+20%" at level 1 gives 10, written as "+10%".
                    If LevelNum = 0 Then
                        resultValue = 0
                    Else
                        Select Case DoCF
                            Case 1
                                resultValue = Val(Left(MasterArray.Item(LevelNum), Len(MasterArray.Item(LevelNum)) - 1))
                            Case 2
                                resultValue = Val(Left(MasterArray.Item(LevelNum), Len(MasterArray.Item(LevelNum)) - 2))
                            Case Else
                                resultValue = Val(MasterArray.Item(LevelNum))
                        End Select
                    End If
                End If
                ' Non-negative results gain "+"; CF mode appends " CF" with a space, and percent
                ' mode appends "%".
                itemString = OutNumberShorter(resultValue)
                If resultValue >= 0 Then itemString = "+" & itemString
                Select Case DoCF
                    Case 1 : itemString = itemString & "%"
                    Case 2 : itemString = itemString & " CF"
                End Select
            ' For multipliers the first character of each step is dropped before Val. "x2/x3" at
            ' level 4 gives (4 − 2) × 1 + 3 = 5, written "*5". Within range the step text is kept
            ' verbatim, e.g. "x3", and level 0 gives "*1".
            Case Else 'We are trusting that UBOUND can only be > LevelNum if the DOCF
                If (LevelNum > MasterArray.Count) OrElse (DoDefault = -1) Then
                    MasterFormula = LCase(TagItem("formula"))
                    If MasterFormula <> "" Then
                        ReplaceAll(MasterFormula, "%level", Str(LevelNum))
                        resultValue = Solver(MasterFormula, Me)
                    Else
                        intValue = Val(Mid(MasterArray.Item(MasterArray.Count), 2))
                        If MasterArray.Count > 1 Then
                            prevIntValue = Val(Mid(MasterArray.Item(MasterArray.Count - 1), 2))
                            prevIntValue = intValue - prevIntValue
                        Else
                            prevIntValue = intValue
                        End If
                        resultValue = LevelNum - MasterArray.Count
                        resultValue = resultValue * prevIntValue
                        resultValue = resultValue + intValue
                    End If
                    itemString = "*" & OutNumberShorter(resultValue)
                Else
                    If LevelNum = 0 Then
                        itemString = "*1"
                    Else
                        itemString = MasterArray(LevelNum)
                    End If
                End If
        End Select


        ' premodsvalue keeps the cost-only result; CalcModifiers may then rewrite value using the
        ' children.
        TagItem("premodsvalue") = itemString
        TagItem("value") = itemString

        CalcModifiers()

        ' valuenum is value without its leading "*", "x", "/" or "+" and without a trailing "%" or
        ' "CF"; a minus is kept, so "+15%" gives "15" and "-20%" gives "-20".
        itemString = TagItem("value")
        FormulaSign = Left(itemString, 1)
        If InStr(1, "*x/+", FormulaSign) > 0 Then
            itemString = Mid(itemString, 2)
        End If
        If Right(itemString, 1) = "%" Then
            itemString = Left(itemString, Len(itemString) - 1)
        ElseIf Right(itemString, 2) = "CF" Then
            itemString = Left(itemString, Len(itemString) - 2)
        End If

        TagItem("valuenum") = itemString

        ' Bonus refresh needs the Owner chain to reach a character; callers that only want numbers
        ' pass True.
        If DoNotUpdateBonuses = False Then
            UpdateMyBonuses()
            UpdateMyConditionals()
        End If
    End Sub
    ''' <summary>
    ''' Walks upward through Owner, starting with this modifier, and returns the first GCATrait
    ''' found.
    ''' </summary>
    Public Function RootOwnerTrait() As GCATrait
        Dim candidate As Object = Me
        Do
            If TypeOf (candidate) Is GCATrait Then
                Return candidate
            Else
                candidate = candidate.Owner
            End If
        Loop
    End Function
    ''' <summary>
    ''' Walks upward through Owner, starting with this modifier, and returns the first GCACharacter
    ''' found; CalcModifiers and XMLWrite depend on it.
    ''' </summary>
    Public Function RootOwnerChar() As GCACharacter
        Dim candidate As Object = Me
        Do
            If TypeOf (candidate) Is GCACharacter Then
                Return candidate
            Else
                candidate = candidate.Owner
            End If
        Loop
    End Function
    Public Sub UpdateMyBonuses()
        ' Get the GCACharacter object so that we can work with it
        Dim BaseObj, selfChar As Object

        'Hunt the root owner
        BaseObj = MyOwner
        ' Starts from the owner and matches the type by name, case-insensitively, rather than with
        ' TypeOf.
        Do
            If LCase(TypeName(BaseObj)) = "gcacharacter" Then
                Exit Do
            End If
            BaseObj = BaseObj.Owner
        Loop
        selfChar = BaseObj

        For bi As Integer = 1 To selfChar.Bonuses.Count
            ' Bonuses are matched to this modifier only by their owner's IDKey. Each changed bonus
            ' is pushed to the character for recalculation; unchanged ones are not.
            If selfChar.Bonuses(bi).Owner.IDKey = Me.IDKey Then
                ' Save the old value, then recalculate the bonus
                Dim oldvalue As Double = selfChar.Bonuses(bi).Value
                selfChar.Bonuses(bi).Calculate()

                ' If the calculation changed the value then warn the character
                If oldvalue <> selfChar.Bonuses(bi).Value Then
                    selfChar.PushRecalcBonus(selfChar.Bonuses(bi))
                End If
            End If
        Next
    End Sub
    Public Sub UpdateMyConditionals()
        Dim BaseObj, selfChar As Object
        'Hunt the root owner
        BaseObj = MyOwner
        Do
            If LCase(TypeName(BaseObj)) = "gcacharacter" Then
                Exit Do
            End If
            BaseObj = BaseObj.Owner
        Loop
        selfChar = BaseObj
        For i As Integer = 1 To selfChar.Conditionals.Count
            ' Every conditional owned by a key equal to this IDKey is recalculated, with no check
            ' on whether its value changed.
            If selfChar.Conditionals(i).Owner.IDKey = Me.IDKey Then
                selfChar.Conditionals(i).Calculate()
            End If
        Next
    End Sub
#End Region

#Region "Tag Modification"
    ''' <summary>
    ''' Str yields " 4"-style text that the TagItem setter trims; Calculate then clamps the result,
    ''' so decrementing from 0 stays at 0 (or at downto).
    ''' </summary>
    Public Sub Decrement()
        Dim a As Long = Val(Me.TagItem("level"))
        Dim b As Long = a - 1
        TagItem("level") = Str(b)
        Calculate()
    End Sub
    ''' <summary>
    ''' Calculate caps the new level at upto, or at 1 for a single-step cost.
    ''' </summary>
    Public Sub Increment()
        Dim a As Long = Val(Me.TagItem("level"))
        Dim b As Long = a + 1
        TagItem("level") = Str(b)
        Calculate()
    End Sub
    ''' <summary>
    ''' Name, extension, full name and group cannot be deleted this way; other keys are lowercased
    ''' and removed when present, and a missing key is ignored.
    ''' </summary>
    Public Sub DeleteTag(ByVal Tag As String)
        Dim t As String = LCase(Tag)
        Select Case t
            Case "name"
            Case "nameext"
            Case "fullname"
            Case "group"
            Case Else
                If Tags.ContainsKey(t) = True Then
                    Tags.Remove(t)
                End If
        End Select
    End Sub
#End Region

#Region "XML Handling"
    ''' <summary>
    ''' Clears nested collections depth-first, so every grandchild collection is emptied before its
    ''' parent.
    ''' </summary>
    Public Sub TerminateMods(ByVal ModCollection As MultiSortedModCollection)
        For x As Integer = 1 To ModCollection.Count
            TerminateMods(ModCollection(x).Mods)
        Next
        ModCollection.Clear()
    End Sub
    ''' <summary>
    ''' Writes one &lt;modifier idkey="..."&gt; element. Known tags are written in a fixed order,
    ''' whatever remains in the copy goes under &lt;extended&gt; as name/value pairs, then child
    ''' modifiers and this modifier's bonus block follow.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Dim TagName, TagValue As String
        Dim TagDictionaryCopy As Dictionary(Of String, String)
        Writer.WriteStartElement("modifier")
        Writer.WriteAttributeString("idkey", IDKey)
        ' Works on a fresh dictionary so the calls below can change it without touching Tags;
        ' "addmode" is removed so it is never written.
        TagDictionaryCopy = TagDictionaryDeep
        TagValue = ""
        TagDictionaryCopy.Remove("addmode") 'obsolete tag
        FileWriteGCA5TagElement("name", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("nameext", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("group", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("cost", TagDictionaryCopy, Writer, True, False)
        FileWriteGCA5TagElement("formula", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("forceformula", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("level", TagDictionaryCopy, Writer, True, False)
        FileWriteGCA5TagElement("premodsvalue", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("value", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("valuenum", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("gives", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("conditional", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("round", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("shortname", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("page", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("mods", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("tier", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("upto", TagDictionaryCopy, Writer, False, False)
        FileWriteGCA5TagElement("levelnames", TagDictionaryCopy, Writer, False, False)

        If TagDictionaryCopy.Count > 0 Then
            Writer.WriteStartElement("extended")
            Writer.WriteAttributeString("count", TagDictionaryCopy.Count)
            Dim item As KeyValuePair(Of String, String)
            For Each item In TagDictionaryCopy
                TagName = item.Key
                TagValue = item.Value

                'legacy code on next five lines
                If TagName.EndsWith("$") Then
                    ' Keys ending in "$" or "#" are written as ".str" or ".num", e.g. "cost$"
                    ' becomes "cost.str".
                    TagName = RemoveFromEnd(TagName, "$", True)
                    TagName = TagName & ".str"
                ElseIf TagName.EndsWith("#") Then
                    TagName = RemoveFromEnd(TagName, "#", True)
                    TagName = TagName & ".num"
                End If

                Writer.WriteStartElement("extendedtag")
                Writer.WriteElementString("tagname", TagName.ToLower)
                Writer.WriteElementString("tagvalue", TagValue)
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
        End If

        'NOW WE DO MODS
        If Me.Mods.Count > 0 Then
            ' Each child writes its own complete <modifier> element, so nesting is preserved
            ' recursively.
            Writer.WriteStartElement("modifiers")
            Writer.WriteAttributeString("count", Mods.Count)
            For x As Integer = 1 To Me.Mods.Count
                Mods(x).XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If

        ' Bonuses belong to the root character, so it writes those owned by this IDKey inside this
        ' element.
        RootOwnerChar.FileWriteGCA5BonusBlock(Me.IDKey, Writer)

        Writer.WriteEndElement() 'MODIFIER
    End Sub
    ''' <summary>
    ''' Reads the contents of the current &lt;modifier&gt; element. The idkey attribute is kept, or
    ''' a new key is issued so a pasted copy cannot collide. Each element name becomes the pending
    ''' tag and the following text node becomes its value. Nested modifiers consume their own end
    ''' tags, so only this element's &lt;/modifier&gt; ends the loop.
    ''' </summary>
    Public Function XMLRead(ByVal BaseChar As GCACharacter, _
                            ByVal reader As System.Xml.XmlReader, _
                            Optional ByVal IssueNewKeys As Boolean = False) As Boolean
        Dim txt As String = ""
        If IssueNewKeys = False Then
            Dim KeyIdentifier As String = reader.GetAttribute("idkey")
            IDKey = CLng(KeyIdentifier)
        Else
            IDKey = BaseChar.NewKey
        End If
        reader.MoveToElement()
        While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case reader.Name
                        Case "modifiers"
                            XMLReadModsBlock(BaseChar, reader, IssueNewKeys)
                        Case "bonuses"
                            XMLReadBonusesBlock(BaseChar, reader)
                        Case "conditionals"
                            XMLReadConditionalsBlock(BaseChar, reader)
                        Case "extended"
                            XMLReadExtendedBlock(BaseChar, reader)
                        Case Else
                            txt = reader.Name

                            'Legacy code
                            If txt.EndsWith(".str") Then
                                ' Element names ending ".str" or ".num" are mapped back to "$" or
                                ' "#" keys, reversing XMLWrite's mapping for tag names.
                                txt = RemoveFromEnd(txt, ".str", True)
                                txt = txt & "$"
                            ElseIf txt.EndsWith(".num") Then
                                txt = RemoveFromEnd(txt, ".num", True)
                                txt = txt & "#"
                            End If

                    End Select
                Case Xml.XmlNodeType.Text
                    ' An empty element yields no text node, so its tag stays unset rather than
                    ' becoming "".
                    TagItem(txt) = reader.Value
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = "modifier" Then Exit While
            End Select
        End While
        Return True
    End Function
    ''' <summary>
    ''' Pairs each &lt;tagname&gt; text with the following &lt;tagvalue&gt; text. A value with no
    ''' preceding name is dropped, and any other element resets the pending pair.
    ''' </summary>
    Private Function XMLReadExtendedBlock(ByVal BaseChar As GCACharacter, _
                                      ByVal reader As System.Xml.XmlReader) As Boolean
        Dim txt As String = ""
        Dim tagtype As Integer = 0 '0=none, 1 = tagname, 2= value
        While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case reader.Name
                        Case "tagname"
                            tagtype = 1
                        Case "tagvalue"
                            tagtype = 2
                        Case Else
                            txt = ""
                            tagtype = 0
                    End Select
                Case Xml.XmlNodeType.Text
                    Select Case tagtype
                        Case 1 : txt = reader.Value
                        Case 2
                            If txt <> "" Then TagItem(txt) = reader.Value
                            txt = ""
                            tagtype = 0
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = "extended" Then Exit While
            End Select
        End While
        Return True
    End Function
    ''' <summary>
    ''' Each child is owned by this modifier before it reads, so its bonus blocks and owner walks
    ''' lead back through here; it is added under its CollectionKey.
    ''' </summary>
    Private Function XMLReadModsBlock(ByVal BaseChar As GCACharacter, _
                                      ByVal reader As System.Xml.XmlReader, _
                                      Optional ByVal IssueNewKeys As Boolean = False) As Boolean
        While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case reader.Name
                        Case "modifier"
                            Dim cmod As New GCAModifier
                            cmod.Owner = Me
                            cmod.XMLRead(BaseChar, reader, IssueNewKeys)
                            Mods.Add(cmod, cmod.CollectionKey)
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = "modifiers" Then Exit While
            End Select
        End While
        Return True
    End Function
    ''' <summary>
    ''' Each bonus gets this modifier as owner and a temporary key, and is added to both the
    ''' character's bonus list and its cached list.
    ''' </summary>
    Private Function XMLReadBonusesBlock(ByVal BaseChar As GCACharacter, _
                                         ByVal reader As System.Xml.XmlReader) As Boolean
        While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case reader.Name
                        Case "bonus"
                            Dim cbon As New Bonus
                            cbon.Owner = Me
                            cbon.IDKey = NewTempKey()
                            cbon.XMLRead(reader)
                            BaseChar.Bonuses.Add(cbon)
                            BaseChar.CachedBonuses.Add(cbon)
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = "bonuses" Then Exit While
            End Select
        End While
        Return True
    End Function
    ''' <summary>
    ''' Conditional entries are stored as "bonus" elements and read the same way, but are added to
    ''' the conditional lists.
    ''' </summary>
    Private Function XMLReadConditionalsBlock(ByVal BaseChar As GCACharacter, _
                                            ByVal reader As System.Xml.XmlReader) As Boolean
        While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case reader.Name
                        Case "bonus"
                            Dim cbon As New Bonus
                            cbon.Owner = Me
                            cbon.IDKey = NewTempKey()
                            cbon.XMLRead(reader)
                            BaseChar.Conditionals.Add(cbon)
                            BaseChar.CachedConditionals.Add(cbon)
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = "conditionals" Then Exit While
            End Select
        End While
        Return True
    End Function
#End Region

#Region "Touch List Code"
    ''' <summary>
    ''' Does nothing unless tracking is on. The entry text is its own key, so a repeated entry for
    ''' the same file is kept only once.
    ''' </summary>
    Public Sub AddTouchListEntry(ByVal FileName As String, ByVal Entry As String)
        If EngineConfig.TrackBookTouches = False Then Exit Sub
        If TouchList.ContainsKey(FileName) Then
            If TouchList(FileName).Contains(Entry) Then
            Else
                TouchList(FileName).Add(Entry, Entry)
            End If
        Else
            TouchList.Add(FileName, New Collection)
            TouchList(FileName).Add(Entry, Entry)
        End If
    End Sub
    ''' <summary>
    ''' Builds an RTF fragment: each file name in its own styled paragraph, followed by its entries,
    ''' or a "None." line when the list is empty.
    ''' </summary>
    Public Function TouchOutputRTF() As String
        Dim outstring As New System.Text.StringBuilder(256)
        If TouchList.Count > 0 Then
            For Each Group As KeyValuePair(Of String, Collection) In TouchList
                Dim StringToAdd As String
                Dim Filename As String = Group.Key
                ' Backslashes in file names are doubled because RTF treats a backslash as a
                ' control character; entries are not escaped, so their own RTF codes, such as the
                ' DupeTag marker, take effect.
                ReplaceAll(Filename, "\", "\\")
                outstring.Append("\par {\f1\cf3 " & Filename & "}")
                Dim ClearPassCollection As Collection = Group.Value
                For Each item As String In ClearPassCollection
                    StringToAdd = item
                    outstring.Append("\par {\f1\cf0    " & StringToAdd & "}")
                Next
            Next
        Else
            outstring.Append("{\f1\b\cf1    None. }")
        End If
        Return outstring.ToString
    End Function
#End Region

#Region "GCA5 Naming convention"
    Public Function TagListSegmentInsert(ByVal TagListSegment As String) As Boolean
        Dim t() As String = New String(0) {}
        Dim v() As String = New String(0) {}
        ReturnTagItems(TagListSegment, t, v)

        'to flag if any attempts to violate name/nameext
        Dim Successful As Boolean = True
        ' Name and NameExt are refused and make the result False, while the remaining tags are
        ' still processed.
        For x As Integer = 1 To UBound(t)
            Select Case LCase(t(x))
                Case "name", "nameext"
                    Notify("Request to insert into Name or NameExt of item '" & FullName & "' refused.", Priority.None)
                    Successful = False
                    'Notice nothing is done!
                Case "initmods"
                    ' initmods lists are separated by "|", so they use the alternate insert; other
                    ' tags use the default list insert.
                    Dim Temp As String = TagItem(t(x))
                    InsertItemIntoListAlt(v(x), Temp, "|")
                    TagItem(t(x)) = Temp
                Case Else
                    Dim Temp As String = TagItem(t(x))
                    InsertItemIntoList(v(x), Temp)
                    TagItem(t(x)) = Temp
            End Select
        Next x
        Return Successful
    End Function
    ''' <summary>
    ''' Overwrites tags with the segment's values; Name and NameExt are refused and make the result
    ''' False, while the remaining tags are still written.
    ''' </summary>
    Public Function TagListSegmentReplace(ByVal TagListSegment As String) As Boolean
        Dim t() As String = New String(0) {}
        Dim v() As String = New String(0) {}
        ReturnTagItems(TagListSegment, t, v)

        'to flag if any attempts to violate name/nameext
        Dim Successful As Boolean = True
        For x As Integer = 1 To UBound(t)
            Select Case LCase(t(x))
                Case "name", "nameext"
                    Notify("Request to replace Name or NameExt of item '" & FullName & "' refused.", Priority.None)
                    Successful = False
                    'Notice nothing is done!
                Case Else
                    TagItem(t(x)) = v(x)
            End Select
        Next x
        Return Successful
    End Function
#End Region

End Class
