Imports System.Xml

<Serializable()> _
Public Class ModeManager
    Implements System.Collections.IEnumerable

    Private MyModes As New Collection
    Private MyOwner As Object

    Public Sub New(ByVal Owner As Object)
        ' Constructor
        MyOwner = Owner
    End Sub

    Public ReadOnly Property Owner() As Object
        Get
            Return MyOwner
        End Get
    End Property

    Public Function AddMode(ByVal NewMode As Mode) As Boolean
        ' Allows an outside source to add a mode
        If MyModes Is Nothing Then Return False
        ' A mode whose key is already present is refused and keeps its old Index.
        If MyModes.Contains(NewMode.CollectionKey) Then Return False
        MyModes.Add(NewMode, NewMode.CollectionKey)
        ' Index is 1-based and matches the mode's position in the collection.
        NewMode.Index = MyModes.Count
        Return True
    End Function

    Public Function AddModeBefore(ByVal NewMode As Mode, ByVal BeforeIndex As Integer) As Boolean
        ' Allows an outside source to insert a Mode before a particular index
        If MyModes Is Nothing Then Return False
        If MyModes.Contains(NewMode.CollectionKey) Then Return False
        ' The insert shifts later modes down, so every Index must be reset.
        MyModes.Add(NewMode, NewMode.CollectionKey, BeforeIndex)
        Renumber()
        Return True
    End Function
    Private Sub Renumber()
        ' Re-number the modes, in case one has been added in the middle
        Dim Loopc As Integer, ChangeMode As Mode

        For Loopc = 1 To MyModes.Count
            ChangeMode = CType(MyModes(Loopc), Mode)
            ChangeMode.Index = Loopc
        Next
    End Sub
    Public Function Count() As Integer
        ' Returns the count of Modes in this collection
        If MyModes Is Nothing Then Return 0
        Return MyModes.Count
    End Function
    Public Function Mode(ByVal Index As Integer) As Mode
        ' Return the mode at a specific index
        If MyModes Is Nothing Then Return Nothing
        ' Out-of-range indexes are clamped rather than rejected. With 3 modes, 0 gives mode 1 and
        ' 9 gives mode 3. An empty list clamps to 0 and returns Nothing.
        If Index < 1 Then Index = 1
        If Index > MyModes.Count Then Index = MyModes.Count
        If Index = 0 Then Return Nothing

        Dim GetMode As Mode = CType(MyModes(Index), Mode)

        Return GetMode
    End Function
    Public Sub ClearMode(ByVal Index As Integer)
        ' Clear the specified mode
        If Index < 1 Then Return
        ' Unlike Mode, out-of-range indexes are ignored here rather than clamped.
        If Index > MyModes.Count Then Return

        Dim TargetMode As Mode = CType(MyModes(Index), Mode)

        TargetMode.Clear()
    End Sub
    Public Sub DeleteMode(ByVal Index As Integer)
        ' delete the specified mode
        If Index < 1 Then Return
        If Index > MyModes.Count Then Return

        MyModes.Remove(Index)
        ' Keeps the remaining Index values contiguous from 1.
        Renumber()
    End Sub
    Public Sub DeleteMode(ByVal ModeToDelete As Mode)
        ' delete the specified mode
        DeleteMode(IndexOf(ModeToDelete.Name))
    End Sub
    Public Sub DeleteMode(ByVal ModeName As String)
        Dim Idx As Integer = IndexOf(ModeName)
        If Idx > 0 Then DeleteMode(Idx)
    End Sub
    Public Sub TagItemSet(ByVal Index As Integer, ByVal Tag As String, ByVal Value As String)
        ' Sets a particular mode's tag value
        If MyModes Is Nothing Then Return
        If Index < 1 Then Return
        If Index > MyModes.Count Then Return
        Dim SetMode As Mode = CType(MyModes(Index), Mode)

        ' The trimmed tag is used both for the ModeTags check and for the key test below.
        Tag = Tag.Trim
        If MyOwner IsNot Nothing Then
            Dim MyChar As GCACharacter
            MyChar = modHelperFunctions.RootOwnerChar(MyOwner)
            If MyChar IsNot Nothing Then
                ' When the owner resolves to a character, only tags listed in its ModeTags are
                ' accepted; any other tag is silently ignored.
                If Not MyChar.ModeTags.Contains(Tag) Then Return
            End If
        End If
        SetMode.TagItem(Tag) = Value

        ' Name and Mode are primary keys, so we treat it a little differently if we are adjusting those values
        If Tag = "name" OrElse Tag = "mode" Then
            ' After deleting the last item, Count is Index - 1, so inserting before Index would be
            ' past the end; appending puts it back in the same place.
            If Index = MyModes.Count Then
                ' Last item on the list - can just delete and re-add
                DeleteMode(Index)
                AddMode(SetMode)
            Else
                ' Not the last item - add before, and then delete
                DeleteMode(Index)
                AddModeBefore(SetMode, Index)
            End If
        End If
    End Sub

    Public Function TagItem(ByVal Index As Integer, ByVal Tag As String) As String
        ' Get a particular mode's tag value
        If MyModes Is Nothing Then Return ""
        If Index < 1 Then Index = 1
        If Index > MyModes.Count Then Index = MyModes.Count
        If Index = 0 Then Return ""

        Dim GetMode As Mode = CType(MyModes(Index), Mode)

        Return GetMode.TagItem(Tag)
    End Function
    Public Function Name(ByVal Index As Integer) As String
        ' Get a particular mode's Name value
        If MyModes Is Nothing Then Return ""
        If Index < 1 Then Index = 1
        If Index > MyModes.Count Then Index = MyModes.Count
        If Index = 0 Then Return ""

        Dim GetMode As Mode = CType(MyModes(Index), Mode)

        Return GetMode.Name
    End Function
    Public Function TagItemCount(ByVal Tag As String) As Integer
        ' Get the total count of modes that have the specified tag set, by index
        Dim Sum As Integer = 0
        Dim ItemMode As Mode
        For Each ItemMode In MyModes
            If ItemMode.TagItem(Tag) <> "" Then Sum += 1
        Next
        TagItemCount = Sum
    End Function
    Public Function TagItemAt(ByVal Tag As String, Optional ByVal StartIndex As Integer = 0) As Integer
        ' Get the index at which a particular tag can be found, starting from StartIndex
        ' return 0 if tag not found
        Dim loopc As Integer
        Dim ItemMode As Mode
        If MyModes Is Nothing Then Return 0
        ' A StartIndex of 0 is treated as 1, and the index returned is 1-based.
        If StartIndex = 0 Then StartIndex = 1

        For loopc = StartIndex To MyModes.Count
            ItemMode = CType(MyModes(loopc), Mode)
            If ItemMode.TagItem(Tag) <> "" Then Return loopc
        Next
        Return 0
    End Function
    Public Function IndexOf(ByVal ModeName As String) As Integer
        ' Given the name, finds the index of a mode
        Dim loopc As Integer, ItemMode As Mode
        If MyModes Is Nothing Then Return 0
        For loopc = 1 To MyModes.Count
            ItemMode = CType(MyModes(loopc), Mode)
            ' The name match ignores case, and the first match wins.
            If ItemMode.Name.ToLower = ModeName.ToLower Then Return loopc
        Next
        Return 0
    End Function

    Public Sub AllModesDeleteTag(ByVal Tag As String)
        ' Deletes a tag from every mode.
        Dim ItemMode As Mode
        If MyModes Is Nothing Then Return
        If Tag.Trim = "" Then Return

        For Each ItemMode In MyModes
            ItemMode.DeleteTag(Tag)
        Next
    End Sub

    Public Sub AllModesSetTag(ByVal Tag As String, ByVal Value As String)
        ' This sets a particular tag, for all modes, to the same values, separated by |
        If MyModes Is Nothing Then Return
        Dim Loopc As Integer
        Dim ArrValues(0) As String
        ' Parse the Value into the array
        ArrValues = modTools.ParseArray(Value, "|", ParserMatch.BracesParensQuotes)

        ' Make sure we have enough modes for the array
        Dim HighBound As Integer = UBound(ArrValues)

        ' Only grows the list. For example, with 1 mode and "a|b|c", 2 modes are added, giving a,
        ' b, c. With 4 modes and "x|y", the extra modes repeat the last value, giving x, y, y, y.
        If HighBound > MyModes.Count Then
            ' Figure out what our model mode record will be
            Dim ModelMode As Mode
            Dim WantName As String
            If MyModes.Count > 0 Then
                ModelMode = CType(MyModes(MyModes.Count), Mode)
            Else
                ModelMode = New Mode(MyOwner)
            End If
            ' New modes are held aside until the loop ends, so MyModes.Count keeps its starting
            ' value for the Loopc test.
            Dim NewModes As New Collection
            Dim NewMode As Mode
            For Loopc = 1 To HighBound
                If Loopc > MyModes.Count Then
                    NewMode = New Mode(MyOwner)
                    WantName = NewMode.Name
                    If Loopc > 1 Then
                        ' This makes the assumption that name is set (since that is the key)
                        ModelMode.CopyTo(NewMode)
                        ' The copy also brings the model's name, which is the key. Restoring the
                        ' new mode's own name keeps AddMode from refusing it as a duplicate.
                        NewMode.Name = WantName
                    End If
                    NewModes.Add(NewMode)
                End If
            Next
            If NewModes.Count > 0 Then
                For Each NewMode In NewModes
                    AddMode(NewMode)
                Next
            End If
        End If

        For Loopc = 1 To MyModes.Count
            Dim CurMode As Mode = CType(MyModes(Loopc), Mode)
            If Loopc > HighBound Then
                CurMode.TagItem(Tag) = ArrValues(HighBound)
            Else
                CurMode.TagItem(Tag) = ArrValues(Loopc)
            End If
        Next
    End Sub

    Public Function AllModesGetTag(ByVal Tag As String) As String
        ' This gets and concatenates a particular tag, for all modes
        If MyModes Is Nothing Then Return ""
        Dim Loopc As Integer
        Dim Result As String = ""
        For Loopc = 1 To MyModes.Count
            Dim CurMode As Mode = CType(MyModes(Loopc), Mode)
            If Loopc = 1 Then
                ' Mirrors AllModesSetTag. For example, tags "1", "" and "3" give "1||3", and an
                ' empty list gives "".
                Result = CurMode.TagItem(Tag)
            Else
                Result &= "|" & CurMode.TagItem(Tag)
            End If
        Next
        Return Result
    End Function

    Public Sub CopyTo(ByVal Target As ModeManager)
        ' Copies all modes to the Target
        Dim SrcMode As Mode, NewMode As Mode
        For Each SrcMode In MyModes
            ' Each target mode is a new object owned by the target's owner, so source modes are
            ' not shared. Modes are appended, and duplicate keys are skipped.
            NewMode = New Mode(Target.Owner)
            SrcMode.CopyTo(NewMode)
            NewMode.Owner = Target.Owner
            Target.AddMode(NewMode)
        Next
    End Sub  'CopyTo

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        ' This writes the modes for the object to the XML Stream
        Dim ObjMode As Mode
        ' An empty list writes no element at all.
        If Count() > 0 Then
            Writer.WriteStartElement("attackmodes")
            Writer.WriteAttributeString("count", CStr(Count()))

            For Each ObjMode In MyModes
                ObjMode.XMLWrite(Writer)
            Next

            Writer.WriteEndElement() ' attackmodes
        End If
    End Sub
    Public Function XMLRead(ByVal BaseChar As GCACharacter, ByVal reader As XmlReader) As Boolean
        ' Clear our collection
        MyModes.Clear()

        ' Read in each mode
        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    If reader.Name = "attackmode" Then
                        ' Read in the next mode
                        Dim NewMode As New Mode(Me.Owner)
                        NewMode.XMLRead(BaseChar, reader)
                        AddMode(NewMode)
                    End If
                Case XmlNodeType.EndElement ' Make this let us know we're through
                    ' Reading stops at the closing attackmodes tag, leaving the reader positioned
                    ' there.
                    If reader.Name = "attackmodes" Then Exit Do
            End Select
        Loop

        Return True
    End Function

    Public Function MeleeAttackModes() As ModeManager
        ' returns a new modemanager with only those modes where charreach exists in one of its tags.
        Dim Myself As New ModeManager(MyOwner)
        Dim ItemMode As Mode
        For Each ItemMode In MyModes
            ' The same Mode objects are added rather than copies, so AddMode overwrites their
            ' Index with their position in the returned list.
            If ItemMode.TagItem("charreach") <> "" Then Myself.AddMode(ItemMode)
        Next
        Return Myself
    End Function


    Public Function RangedAttackModes() As ModeManager
        ' returns a new modemanager with only those modes where charrangemax exists in one of its tags.
        Dim Myself As New ModeManager(MyOwner)
        Dim ItemMode As Mode
        For Each ItemMode In MyModes
            If ItemMode.TagItem("charrangemax") <> "" Then Myself.AddMode(ItemMode)
        Next
        Return Myself
    End Function

    ''' <summary>
    ''' Modes with either tag are excluded. A mode that has both tags appears in both the melee and
    ''' ranged lists.
    ''' </summary>
    Public Function NonAttackModes() As ModeManager
        ' returns a new modemanager with only those modes that don't have a charrangemax or charreach Tag
        Dim Myself As New ModeManager(MyOwner)
        Dim ItemMode As Mode
        For Each ItemMode In MyModes
            If ItemMode.TagItem("charrangemax") <> "" Then
                Continue For
            End If
            If ItemMode.TagItem("charreach") <> "" Then
                Continue For
            End If
            Myself.AddMode(ItemMode)
        Next
        Return Myself
    End Function
    Public Function AllModesWithTag(ByVal TagDesired As String) As ModeManager
        ' This returns a new modemanager with all the modes that have the specified tag
        Dim ItemMode As Mode
        Dim Myself As New ModeManager(MyOwner)
        For Each ItemMode In MyModes
            If ItemMode.TagItem(TagDesired) <> "" Then Myself.AddMode(ItemMode)
        Next
        Return Myself
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Allow For Each enumeration - returns Modes
        Return MyModes.GetEnumerator()
    End Function
End Class
