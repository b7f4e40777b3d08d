' Holds a named hit-location table made of roll lines and keyed notes. It is filled either one
' tagged text line at a time through AddTaggedData, or from XML through XMLRead, and it is written
' back with XMLWrite. Lines keep the order they were added and have no key, so repeats accumulate.
' Notes are keyed by their Key, and a repeated key replaces the earlier note through AddNoteLine.
' XMLRead clears the table first, so reading replaces the contents instead of merging into them.
Imports System.Xml

''' <summary>
''' Hit Locations for full bodies
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class HitLocationTable
    ''' <summary>
    ''' XMLWrite opens its element with this tag, and XMLRead stops when it reaches the end element
    ''' of the same name.
    ''' </summary>
    Public Const XMLBlockTag = "hitlocationtable"
    Private _Name As String = ""
    Private _Description As String = ""
    ''' <summary>
    ''' Unkeyed and in insertion order, unlike Notes below, which is keyed by each note's Key.
    ''' </summary>
    Private _Lines As New Collection
    Private _Notes As New Collection

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property Lines() As Collection
        Get
            Return _Lines
        End Get
        Set(ByVal Value As Collection)
            _Lines = Value
        End Set
    End Property

    Public Property Notes() As Collection
        Get
            Return _Notes
        End Get
        Set(ByVal Value As Collection)
            _Notes = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower-cased, so "Torso" and "TORSO" yield the same key.
    ''' </summary>
    ReadOnly Property CollectionKey() As String
        Get
            Return Name.ToLower
        End Get
    End Property

    ''' <summary>
    ''' Fresh collections are assigned instead of emptying the old ones, so a collection obtained
    ''' earlier through Lines or Notes keeps its items.
    ''' </summary>
    Public Sub Clear()
        Name = ""
        Description = ""
        Lines = New Collection
        Notes = New Collection
    End Sub

    ''' <summary>
    ''' Copies the current class to the target instance
    ''' </summary>
    ''' <param name="Target">Target instance of HitLocationTable</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByVal Target As HitLocationTable)
        Dim TargetLine As HitLocationLine
        Dim NewLines As New Collection
        Dim TargetNote As HitLocationNote
        Dim NewNotes As Collection

        Target.Name = Name
        Target.Description = Description

        ' Each line is copied into a new HitLocationLine, so later edits to the target's lines
        ' leave the source untouched.
        For Each SourceLine As HitLocationLine In Lines
            TargetLine = New HitLocationLine
            SourceLine.CopyTo(TargetLine)
            NewLines.Add(TargetLine)
        Next
        Target.Lines = NewLines

        NewNotes = New Collection
        For Each SourceNote As HitLocationNote In Notes
            TargetNote = New HitLocationNote
            SourceNote.CopyTo(TargetNote)
            ' The note is added under its key so the target's Notes support the Contains and
            ' Remove calls that AddNoteLine relies on.
            NewNotes.Add(TargetNote, TargetNote.Key)
        Next
        Target.Notes = NewNotes
    End Sub

    Public Sub AddNoteLine(ByVal NewNote As HitLocationNote)
        ' A Collection throws on a duplicate key, so the existing note is always removed before
        ' the add; the warning is printed only in verbose mode.
        If Notes.Contains(NewNote.Key) Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("Error: Hit Location Table: " _
                                     & Name _
                                     & ": Duplicate Note Key!", _
                                     Priority.Red)
                Notify(Indent(1) & "Current:" & _
                       Notes.Item(NewNote.Key).ToString, Priority.Green)
                Notify(Indent(1) & "New:" & _
                       NewNote.ToString, Priority.Blue)
                Notify("The Current note will be replaced by the New note.", Priority.Red)
                ' A reading line number is reported only when it is positive.
                If EngineConfig.ReadingLineNumber > 0 Then
                    Notify(Indent(1) & "Line # " & _
                           EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
            End If
            Notes.Remove(NewNote.Key)
        End If
        Notes.Add(NewNote, NewNote.Key)
    End Sub

    Public Sub AddLocationLine(ByVal NewLine As HitLocationLine)
        Lines.Add(NewLine)
    End Sub

    ''' <summary>
    ''' The tags are checked in a fixed order: description, then roll, then note. For example, a
    ''' line carrying both roll and description only sets Description. The function returns False
    ''' when none of the three tags is present, and nothing is added in that case.
    ''' </summary>
    Public Function AddTaggedData(ByVal LineToAdd As String) As Boolean
        Dim NewL As HitLocationLine
        Dim NewN As HitLocationNote
        Dim mTags As Dictionary(Of String, String)

        mTags = ReturnTagDictionary(LineToAdd)

        If mTags.ContainsKey("description") Then
            For Each tn As KeyValuePair(Of String, String) In mTags
                Select Case tn.Key
                    Case "description"
                        Description = tn.Value
                End Select
            Next
        ElseIf mTags.ContainsKey("roll") Then
            NewL = New HitLocationLine
            For Each TD As KeyValuePair(Of String, String) In mTags
                Select Case TD.Key
                    Case "roll"
                        NewL.Roll = TD.Value
                    Case "location"
                        NewL.Location = TD.Value
                    Case "penalty"
                        NewL.Penalty = TD.Value
                    Case "notes"
                        NewL.Notes = TD.Value
                End Select
            Next
            Me.AddLocationLine(NewL)
        ElseIf mTags.ContainsKey("note") Then
            NewN = New HitLocationNote
            For Each TD As KeyValuePair(Of String, String) In mTags
                Select Case TD.Key
                    ' Both "note" and "key" set the key; if both tags appear, whichever comes
                    ' later in the dictionary wins.
                    Case "note", "key"
                        NewN.Key = TD.Value
                    Case "text", "value"
                        NewN.Value = TD.Value
                End Select
            Next
            Me.AddNoteLine(NewN)
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the name and description first, then every line, then every note, each in collection
    ''' order.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As Xml.XmlWriter)


        Writer.WriteStartElement(XMLBlockTag)
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("description", Description)


        For Each lt As HitLocationLine In Lines
            lt.XMLWrite(Writer)
        Next

        For Each Note As HitLocationNote In Notes
            Note.XMLWrite(Writer)
        Next

        Writer.WriteEndElement()    ' Close hitlocationtable element
    End Sub

    Public Function XMLRead(ByVal Reader As Xml.XmlReader) As Boolean
        Dim mCurrentElement As String = ""
        Dim mText As String
        Dim XMLHitLocationLine As HitLocationLine
        Dim XMLHitLocationNote As HitLocationNote

        Clear()
        mText = ""

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        ' Line and note elements are handed to their own XMLRead. Any other
                        ' element name is remembered so that the text after it can fill Name or
                        ' Description.
                        Case "hitlocationline"
                            XMLHitLocationLine = New HitLocationLine
                            XMLHitLocationLine.XMLRead(Reader)
                            AddLocationLine(XMLHitLocationLine)
                        Case "hitlocationnote"
                            XMLHitLocationNote = New HitLocationNote
                            XMLHitLocationNote.XMLRead(Reader)
                            AddNoteLine(XMLHitLocationNote)
                        Case Else
                            mCurrentElement = Reader.Name
                    End Select
                Case Xml.XmlNodeType.Text
                    mText = Reader.Value
                    Select Case mCurrentElement
                        Case "name"
                            Name = mText
                        Case "description"
                            Description = mText
                    End Select
                Case XmlNodeType.EndElement
                    ' The loop ends at this table's own end tag. The function returns True in
                    ' every case, including when the reader runs out before that tag.
                    If Reader.Name = XMLBlockTag Then Exit Do
            End Select
        Loop
        Return True
    End Function

End Class
