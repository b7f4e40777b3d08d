''' <summary>
''' List change flags under their other names, the text character file reader, and the template
''' directives that build lists, ask for choices and hand new items to the program.
''' </summary>
Partial Public Class GCACharacter

#Region "List change flags"
    ''' <summary>
    ''' Item, ItemAddSpent and Dirty(ItemType) all mark a trait list as changed, as ListChanged does.
    ''' </summary>
    Public Property Item(ByVal ItemType As Integer) As Boolean
        Get
            Return ListChanged(ItemType)
        End Get
        Set(ByVal value As Boolean)
            ListChanged(ItemType) = value
        End Set
    End Property
    Public Property ItemAddSpent(ByVal ItemType As Integer) As Boolean
        Get
            Return ListChanged(ItemType)
        End Get
        Set(ByVal value As Boolean)
            ListChanged(ItemType) = value
        End Set
    End Property
    Public WriteOnly Property Dirty(ByVal ItemType As Integer) As Boolean
        Set(ByVal value As Boolean)
            ListChanged(ItemType) = value
        End Set
    End Property
#End Region

#Region "Text character files"
    ''' <summary>
    ''' Reads a character saved as text. "Name=", "Player=" and "Version=" lines set those values.
    ''' A "[Description]" or "[Notes]" block holds text (line breaks as &lt;CRLF&gt;) up to the next
    ''' header. Under a trait list header (such as "[Skills]") each line is "keyblock|tags", the
    ''' form AddItemFromSaved reads. Loadouts come from the traits' load tags. Returns False when
    ''' the file can't be read.
    ''' </summary>
    Public Function FileReadGCA4(ByVal FileNameWithPath As String, ByVal Recalculate As Boolean) As Boolean
        Dim Lines() As String
        Try
            Lines = IO.File.ReadAllLines(FileNameWithPath)
        Catch ex As Exception
            Notify("GCACharacter.FileReadGCA4: " & ex.Message, Priority.Red)
            Return False
        End Try
        Dim Section As Integer = 0, ListNum As Integer = 0, Work As String = ""
        Dim Major, Minor, Revision As Integer
        ' The file holds no GCA5 lists (skill types, attributes...): they come from the library first.
        InitStartupValues()
        LoadingSaveData = True
        For Each RawLine As String In Lines
            Dim Line As String = RawLine.Trim
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                If Section <> 0 Then FileReadGCA4CloseSection(Section, Work, Nothing, Major, Minor, Revision)
                Dim Header As String = LCase(Mid(Line, 2, Len(Line) - 2))
                Section = If(Header = "description", 11, If(Header = "notes", 12, 0))
                ListNum = GetListToUseFromName(Header)
                Work = ""
            ElseIf Section <> 0 Then
                Work &= If(Work = "", "", "<CRLF>") & Line
            ElseIf ListNum > 0 AndAlso InStr(Line, "|") > 0 Then
                AddItemFromSaved(ListNum, Line)
            ElseIf InStr(Line, "=") > 0 Then
                Dim Value As String = Mid(Line, InStr(Line, "=") + 1)
                Select Case LCase(Left(Line, InStr(Line, "=") - 1))
                    Case "name" : Name = Value
                    Case "player" : Player = Value
                    Case "version"
                        Dim v() As String = (Value & "..").Split("."c)
                        Major = CInt(Val(v(0))) : Minor = CInt(Val(v(1))) : Revision = CInt(Val(v(2)))
                End Select
            End If
        Next
        If Section <> 0 Then FileReadGCA4CloseSection(Section, Work, Nothing, Major, Minor, Revision)
        ProcessPendingChildKeyList()
        RebuildGCA4LoadOuts()
        LoadingSaveData = False
        Flags = Flags Or CharacterFlags.kJustLoaded
        If Recalculate Then RecalculateAll(True, True)
        Return True
    End Function
#End Region

#Region "Template directives"
    ''' <summary>
    ''' Cuts the first Directive (such as "#choice(") out of Text into LeftText, Args and
    ''' RightText. Returns -1 when a directive inside Args asks to abort, 0 when Args uses a
    ''' protected variable (the directive is then kept in Text and NotHandled), else 1.
    ''' </summary>
    Private Function ReadDirective(ByRef Text As String, ByVal Directive As String, ByRef NotHandled As String, ByVal ProtectedVars() As String,
                                   ByRef LeftText As String, ByRef Args As String, ByRef RightText As String) As Integer
        Dim i As Integer = InStr(1, LCase(Text), Directive, CompareMethod.Binary)
        LeftText = Left(Text, i - 1)
        Args = Mid(Text, i + Len(Directive))
        i = PMatch2(Args, MatchContainers.BracesParensQuotes)
        RightText = Mid(Args, i + 1)
        Args = Left(Args, i - 1)
        NotHandled = ""
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase(Args), LCase(ProtectedVars(i)), CompareMethod.Binary) > 0 Then
                NotHandled = Directive & Args & ")"
                Text = LeftText & NotHandled & RightText
                Return 0
            End If
        Next
        If HandleDirectives(Args, NotHandled, ProtectedVars) Then Return -1
        Return 1
    End Function

    ''' <summary>
    ''' The prefixed names ("SK:Broadsword") of the traits, joined by ", ", each in braces when
    ''' Braced.
    ''' </summary>
    Private Function DirectiveNameList(ByVal Traits As IEnumerable, Optional ByVal Braced As Boolean = False) As String
        Dim Names As New List(Of String)
        For Each t As Object In Traits
            Dim s As String = ReturnListPrefix(CInt(t.ItemType)) & ":" & CStr(t.FullName)
            If Braced Then s = "{" & s & "}"
            If Not Names.Contains(s) Then Names.Add(s)
        Next
        Return String.Join(", ", Names)
    End Function

    Private Function DirectiveSelector(ByVal Spec As String) As TraitSelector
        Dim Selector As New TraitSelector
        RemoveQuotes(Spec)
        RemoveBraces(Spec)
        Selector.SetSelectors(Spec)
        Return Selector
    End Function

    ''' <summary>
    ''' #buildlibraryitemlist(spec): the library traits chosen by a selection spec such as
    ''' "skills where cat includes combat".
    ''' </summary>
    Public Function HandleDirectiveBuildLibraryItemList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Dim L As String = "", A As String = "", R As String = ""
        Dim State As Integer = ReadDirective(Text, "#buildlibraryitemlist(", NotHandled, ProtectedVars, L, A, R)
        If State <= 0 Then Return State < 0
        Text = L & DirectiveNameList(SelectLibraryTraits(MyLibrary, DirectiveSelector(A))) & R
        Return False
    End Function

    ''' <summary>
    ''' #buildcharitemlist(spec): the character's traits chosen by the selection spec.
    ''' </summary>
    Public Function HandleDirectiveBuildCharItemList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Dim L As String = "", A As String = "", R As String = ""
        Dim State As Integer = ReadDirective(Text, "#buildcharitemlist(", NotHandled, ProtectedVars, L, A, R)
        If State <= 0 Then Return State < 0
        Text = L & DirectiveNameList(SelectCharacterTraits(Me, DirectiveSelector(A))) & R
        Return False
    End Function

    ''' <summary>
    ''' #buildlist(spec): the traits chosen by the spec from the library and from the character,
    ''' each name once.
    ''' </summary>
    Public Function HandleDirectiveBuildList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Dim L As String = "", A As String = "", R As String = ""
        Dim State As Integer = ReadDirective(Text, "#buildlist(", NotHandled, ProtectedVars, L, A, R)
        If State <= 0 Then Return State < 0
        Dim Found As New List(Of Object)
        For Each t As Object In SelectLibraryTraits(MyLibrary, DirectiveSelector(A)) : Found.Add(t) : Next
        For Each t As Object In SelectCharacterTraits(Me, DirectiveSelector(A)) : Found.Add(t) : Next
        Text = L & DirectiveNameList(Found) & R
        Return False
    End Function

    ''' <summary>
    ''' #buildselectlist(spec): like #buildlibraryitemlist, each name in braces, for a select
    ''' list.
    ''' </summary>
    Public Function HandleBuildSelectList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Dim L As String = "", A As String = "", R As String = ""
        Dim State As Integer = ReadDirective(Text, "#buildselectlist(", NotHandled, ProtectedVars, L, A, R)
        If State <= 0 Then Return State < 0
        Text = L & DirectiveNameList(SelectLibraryTraits(MyLibrary, DirectiveSelector(A)), True) & R
        Return False
    End Function

    ''' <summary>
    ''' #choice(a, b, ...) asks for one entry, #choicelist(a, b, ...) for any number; the
    ''' directive becomes the chosen entries joined by ", ". Cancelling aborts (returns True).
    ''' </summary>
    Public Function HandleDirectiveChoice(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Return DirectiveChoose(Text, "#choice(", NotHandled, ProtectedVars, False)
    End Function
    Public Function HandleDirectiveChoiceList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Return DirectiveChoose(Text, "#choicelist(", NotHandled, ProtectedVars, True)
    End Function
    Private Function DirectiveChoose(ByRef Text As String, ByVal Directive As String, ByRef NotHandled As String, ByVal ProtectedVars() As String, ByVal Many As Boolean) As Boolean
        Dim L As String = "", A As String = "", R As String = ""
        Dim State As Integer = ReadDirective(Text, Directive, NotHandled, ProtectedVars, L, A, R)
        If State <= 0 Then Return State < 0
        Dim Options As New DialogOptions_Choose
        Options.FormTitle = "Choose"
        Options.FormExplainer = "Please select " & If(Many, "the items you want.", "one item.")
        Options.MinNumber = 1
        Options.SelectByNumberOrByCost = 1
        Options.MaxNumber = If(Many, 0, 1)
        Options.ListItems = New Collection
        Dim Entries() As String = ParseArray(A, ",", ParserMatch.BracesParensQuotes)
        For i As Integer = 1 To UBound(Entries)
            Dim Entry As New ChooseListItem
            Entry.Name = Entries(i)
            Entry.DisplayName = Entries(i)
            RemoveQuotes(Entry.DisplayName)
            RemoveBraces(Entry.DisplayName)
            Entry.SourceIndex = i
            Options.ListItems.Add(Entry)
        Next
        If Many Then RaiseEvent MultiChoiceNeeded(Me, Options) Else RaiseEvent ItemChoiceNeeded(Me, Options)
        If Options.WasCanceled Then Return True
        Dim Chosen As New List(Of String)
        For Each Entry As ChooseListItem In Options.ListItems
            If Entry.Selected Then Chosen.Add(Entry.Name)
        Next
        Text = L & String.Join(", ", Chosen) & R
        Return False
    End Function

    ''' <summary>
    ''' Removes a directive (with any "(...)" after it) from whichever tags of the trait hold it.
    ''' </summary>
    Private Sub RemoveDirectiveFromTags(ByVal Trait As GCATrait, ByVal Directive As String)
        For Each kv As KeyValuePair(Of String, String) In Trait.TagDictionary
            Dim Value As String = kv.Value
            Dim i As Integer = InStr(LCase(Value), Directive)
            If i = 0 Then Continue For
            Dim Rest As String = Mid(Value, i + Len(Directive))
            If Rest.StartsWith("(") Then Rest = Mid(Rest, PMatch(Rest) + 1)
            Value = Trim(Left(Value, i - 1) & Rest).Trim(","c, " "c)
            If Value = "" Then Trait.DeleteTag(kv.Key) Else Trait.TagItem(kv.Key) = Value
        Next
    End Sub

    ''' <summary>
    ''' #edit: the new item is handed to the program for editing.
    ''' </summary>
    Public Sub HandleDirectiveEdit(ByVal ItemKey As Long)
        Dim Trait As GCATrait = Items("k" & ItemKey)
        If Trait Is Nothing Then Exit Sub
        RemoveDirectiveFromTags(Trait, "#edit")
        RaiseEvent EditItem(Me, Trait)
    End Sub

    ''' <summary>
    ''' #buildit: unless NoBuild, the new item is handed to the program to be built.
    ''' </summary>
    Public Sub HandleDirectiveBuildIt(ByVal ItemKey As Long, ByVal NoBuild As Boolean)
        Dim Trait As GCATrait = Items("k" & ItemKey)
        If Trait Is Nothing Then Exit Sub
        RemoveDirectiveFromTags(Trait, "#buildit")
        If Not NoBuild Then RaiseEvent BuildItem(Me, Trait)
    End Sub

    ''' <summary>
    ''' #buildcombo: unless NoBuild, the new combination is handed to the program to be put
    ''' together; the program sets IsAborting to drop it.
    ''' </summary>
    Public Sub HandleDirectiveBuildCombo(ByVal Trait As GCATrait, ByVal NoBuild As Boolean)
        RemoveDirectiveFromTags(Trait, "#buildcombo")
        If Not NoBuild Then RaiseEvent BuildCombo(Me, Trait)
    End Sub
#End Region

End Class
