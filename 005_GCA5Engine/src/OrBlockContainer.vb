Option Strict On
Option Explicit On

'Contains an OR collection of possibly-complex criteria used to compare one tag or trait type (and all conditions inside an OR block must be of the same type).
<Serializable()> _
Public Class OrBlockContainer
    Public Property ListType As TraitTypes
    Public Property ORBlocks As Collection
    Public Sub New()
        ListType = TraitTypes.Other
        ORBlocks = New Collection
        Clear()
    End Sub
    Public Sub New(ByVal SourceDeclaration As String)
        ListType = TraitTypes.Other
        ORBlocks = New Collection
        CreateFromSource(SourceDeclaration)
    End Sub

    ''' <summary>
    ''' Blocks are joined with " | " and the trailing separator is trimmed. With no blocks the
    ''' result is empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = ""
        Dim blk As obcORBlock
        For Each blk In ORBlocks
            s &= blk.ToString & " | "
        Next
        s = RemoveFromEnd(s, " | ", True)
        Return s
    End Function
    'Completely clear this container
    Public Sub Clear()
        ListType = TraitTypes.Other
        ORBlocks = New Collection
    End Sub

    'Copy the current definition into the Target container
    Public Sub CopyTo(ByVal Target As TagComparisonContainer)
        Target.ListType = ListType
        ' New collections and new block objects make a deep copy, so later edits to Target's
        ' blocks leave this container unchanged.
        Target.ORBlocks = New Collection
        Dim blk As obcORBlock
        Dim trg As obcORBlock
        For Each blk In ORBlocks
            trg = New obcORBlock
            blk.CopyTo(trg)
            Target.ORBlocks.Add(trg)
        Next
    End Sub

    'Create the definition from the value in SourceDeclaration, where the string is in the format [expression1] | [expression2]
    Public Sub CreateFromSource(ByVal SourceDeclaration As String)
        ' ListType is reset to Other here and is not taken from the source text.
        Clear()
        ORBlocks = BreakIntoBlocks(SourceDeclaration)
    End Sub
    'Given a string of the form [expression1] | [expression2], convert to a Collection of obcORBlock objects
    Private Function BreakIntoBlocks(ByVal SourceDeclaration As String) As Collection
        'SourceObject is of the form [expression1] | [expression2]; set up a Collection of all individual expressions as ORBlocks (viz. an expression can be evaluated to by an OR)
        Dim blks As Collection = New Collection
        Dim a(0) As String
        a = ParseArray(SourceDeclaration, "|", ParserMatch.BracesParensQuotes)
        Dim i As Integer
        Dim newblk As obcORBlock
        ' Parsed parts are read from index 1, and element 0 is never used as a part.
        For i = 1 To UBound(a)
            newblk = New obcORBlock
            newblk.ANDItems = BreakIntoANDs(a(i))
            blks.Add(newblk)
        Next
        Return blks
    End Function

    'Given a string of the form [expression1] , [expression2], convert to a Collection of obcANDItem objects
    Private Function BreakIntoANDs(ByVal SourceDeclaration As String) As Collection
        Dim cll As Collection = New Collection
        Dim a(0) As String
        a = ParseArray(SourceDeclaration, ",&+", ParserMatch.BracesParensQuotes)
        Dim i As Integer
        For i = 1 To UBound(a)
            RemoveQuotes(a(i))
            RemoveBraces(a(i))
        Next
        Dim newitem As obcANDItem
        Dim j As Integer
        Dim tmp As String
        For i = 1 To UBound(a)
            newitem = New obcANDItem
            ' A part starting with "(" is a nested OR list. The opening paren is dropped, PMatch2
            ' locates its partner, and only the text between them goes back to BreakIntoBlocks, so
            ' nesting recurses to any depth.
            If Left$(a(i), 1) = "(" Then
                'An OR block nested inside; parse it and add it to the ORBlocks collection of the andItem
                tmp = a(i)
                tmp = Mid$(tmp, 2)
                j = PMatch2(tmp, MatchContainers.BracesParensQuotes)
                tmp = Left$(tmp, j - 1)
                newitem.ORBLocks = BreakIntoBlocks(tmp)
            Else
                ' Plain text loses its enclosing quotes or braces, and obcANDItem.ToString adds
                ' one of them back when writing.
                tmp = a(i)
                RemoveQuotes(tmp)
                RemoveBraces(tmp)
                newitem.AndText = tmp.Trim
            End If
            cll.Add(newitem)
        Next
        Return cll
    End Function

    'Return true if the ANDs of any ORBlock evaluate true for this trait
    Public Function ComparisonIsTrue(ByVal TagOwner As ITaggedObject) As Boolean
        Return ComparisonIsTrue(TagOwner, ORBlocks)
    End Function
    Private Function ComparisonIsTrue(ByVal TagOwner As ITaggedObject, ByVal orItems As Collection) As Boolean
        Dim b As obcORBlock
        Dim ok As Boolean = False
        For Each b In orItems
            ' Evaluation stops at the first true block, and an empty collection gives False.
            ok = CompareANDItems(TagOwner, b.ANDItems)
            If ok Then Exit For
        Next
        Return ok
    End Function
    Private Function CompareANDItems(ByVal TagOwner As ITaggedObject, ByVal andItems As Collection) As Boolean
        Dim itm As obcANDItem
        Dim ok As Boolean = False
        Dim ORresults As String = ""
        For Each itm In andItems
            If ok = False Then Exit For
        Next
        Return ok
    End Function
End Class

<Serializable()> _
Public Class obcORBlock
    Public Sub New()
        ANDItems = New Collection
    End Sub
    Public Property ANDItems As Collection
    ''' <summary>
    ''' Items are joined with " &amp; ", so text written here is read back through BreakIntoANDs.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = ""
        Dim itm As obcANDItem
        For Each itm In ANDItems
            s &= itm.ToString & " & "
        Next
        s = RemoveFromEnd(s, " & ", True)
        Return s
    End Function

    Public Sub CopyTo(ByVal Target As obcORBlock)
        Target.ANDItems = New Collection
        Dim itm As obcANDItem
        Dim newitm As obcANDItem
        For Each itm In ANDItems
            newitm = New obcANDItem
            itm.CopyTo(newitm)
            Target.ANDItems.Add(newitm)
        Next

    End Sub
End Class
<Serializable()> _
Public Class obcANDItem
    Public Sub New()
        ORBLocks = New Collection
    End Sub
    Public Property AndText As String
    Public Property ORBLocks As Collection
    Public Overrides Function ToString() As String
        Dim s As String = ""

        ' Nested blocks take precedence over AndText when writing, and are wrapped in parens so
        ' BreakIntoANDs recognises them as a nested OR list.
        If ORBLocks.Count > 0 Then
            Dim b As obcORBlock
            For Each b In ORBLocks
                s &= b.ToString & " | "
            Next
            s = RemoveFromEnd(s, " | ", True)
            s = ("(" & s & ")")
        ElseIf InStr(AndText, """", CompareMethod.Binary) > 0 Then
            s = EncloseInBraces(AndText)
        Else
            s = EncloseInQuotes(AndText)
        End If
        Return s
    End Function

    Public Sub CopyTo(ByVal Target As obcANDItem)
        ' Strings are immutable, so only the block collections need new objects for the copy to be
        ' independent.
        Target.AndText = AndText
        Target.ORBLocks = New Collection
        Dim orb As obcORBlock
        Dim newblk As obcORBlock
        For Each orb In ORBLocks
            newblk = New obcORBlock
            orb.CopyTo(newblk)
            Target.ORBLocks.Add(newblk)
        Next

    End Sub
End Class
