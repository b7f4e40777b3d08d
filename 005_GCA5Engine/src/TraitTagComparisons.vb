' Parses a tag selection spec of the form "<list name> where <conditions>" into a tree and tests
' tagged objects against it. TagComparisonContainer holds ORBlock objects, each ORBlock holds
' ANDItem objects, and an ANDItem is either one tag comparison or a parenthesized group with its
' own ORBlocks, so the tree can nest to any depth. CreateFromSource builds the tree through the
' mutually recursive BreakIntoBlocks and BreakIntoANDs, ComparisonIsTrue walks it the same way,
' and the ToString and ToBBCodeString members render it back to text. CopyTo on each class
' deep-copies its level, so the copy shares no collection with the source.
Imports VB6 = Microsoft.VisualBasic

''' <summary>
''' A tag comparison container provides a containing resource for parsed tag comparison values.
''' </summary>
''' <remarks></remarks>

<System.Serializable()> Public Class TagComparisonContainer

#Region " Class-level Variables "

    ''' <summary>
    ''' A VB6 collection which holds the list of ORBlocks which need to be evaluated (OR'd with each other, in the spec).
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ORBlocks() As New VB6.Collection
    ''' <summary>
    ''' The type of list into which to search (advantage, disadvantage, etc.).
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ListType() As TraitTypes = TraitTypes.Other

#End Region

#Region " Class Behavior "

    ''' <summary>
    ''' The default constructor. Clears the class-level variables.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Clear()
    End Sub
    ''' <summary>
    ''' Overloaded constructor. Creates a tag comparison container from the source declaration.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal SourceDeclaration As String)
        ' CreateFromSource starts with Clear, so this constructor also begins from the empty state
        ' before parsing.
        CreateFromSource(SourceDeclaration)
    End Sub
    ''' <summary>
    ''' Overloads the ToString method. Converts the tag comparison structure (and it's children) into a single string.
    ''' </summary>
    ''' <returns>The tag comparison structure (with embedded ORBlocks) as a string.</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        Dim tStr As String
        Dim tORBlock As ORBlock

        ' Example: with two blocks rendering "a = {x}" and "b = {y}", the result is the list name
        ' followed by " where a = {x} | b = {y}"; the trailing separator is trimmed after the
        ' loop.
        tStr = ReturnListNameNew(ListType) & " where "

        For Each tORBlock In ORBlocks
            tStr &= tORBlock.ToString & " | "
        Next

        tStr = RemoveFromEnd(tStr, " | ", True)

        ToString = tStr

    End Function
    ''' <summary>
    ''' Joins the blocks the same way as ToString but leaves out the list name and " where ".
    ''' </summary>
    Public Function ToStringNoTraits() As String

        Dim tStr As String
        Dim tORBlock As ORBlock

        tStr = ""
        For Each tORBlock In ORBlocks
            tStr &= tORBlock.ToString & " | "
        Next
        tStr = RemoveFromEnd(tStr, " | ", True)
        ToStringNoTraits = tStr

    End Function
    Public Function ToBBCodeString() As String

        Dim tStr As String
        Dim tORBlock As ORBlock
        Dim RowLevel As Integer = 0
        ' The six shade names are used in turn, one per top-level block, and the index wraps to 0
        ' after the last, so a seventh block gets LemonChiffon again.
        Dim ColoringStrings() As String = New String() {"LemonChiffon", "LightGreen", "LightPink", "LightSkyBlue", "Moccasin", "PaleTurquoise"}
        Dim CurrentCIndex As Integer = 0

        tStr = "[color=blue]" & ReturnListNameNew(ListType) & "[/color] where[p]"

        For Each tORBlock In ORBlocks
            tStr &= "[shade=" & ColoringStrings(CurrentCIndex) & "]"
            ' Top-level blocks start at level 1, which ANDItem.ToBBCodeString uses to pick the
            ' highlight shade for nested groups.
            tStr &= tORBlock.ToBBCodeString(RowLevel + 1)
            tStr &= "[/shade]"
            tStr &= " [color=red][b]|[/b][/color] "

            CurrentCIndex += 1
            If CurrentCIndex > UBound(ColoringStrings) Then CurrentCIndex = 0
        Next
        ' The text removed here must match the separator appended in the loop exactly, or the last
        ' bar would stay at the end.
        tStr = RemoveFromEnd(tStr, " [color=red][b]|[/b][/color] ", True)
        ToBBCodeString = tStr

    End Function
    ''' <summary>
    ''' Unlike ToBBCodeString, this uses no shading and a non-bold separator, and renders each block
    ''' at the default level 0.
    ''' </summary>
    Public Function ToBBCodeStringNoTraits() As String

        Dim tStr As String
        Dim tORBlock As ORBlock

        tStr = ""
        For Each tORBlock In ORBlocks
            tStr &= tORBlock.ToBBCodeString & " [color=red]|[/color] "
        Next
        tStr = RemoveFromEnd(tStr, " [color=red]|[/color] ", True)
        ToBBCodeStringNoTraits = tStr

    End Function
    ''' <summary>
    ''' Clears the class-level variables.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()

        ListType = TraitTypes.Other
        ' A new collection is assigned rather than the old one being emptied, so a collection a
        ' caller got earlier from ORBlocks keeps its contents.
        ORBlocks = New VB6.Collection

    End Sub
    ''' <summary>
    ''' Copies this instance to the target. Ensures that all collections / objects inside of this instance are new, completely distinct instantiations of those objects (no shared references).
    ''' </summary>
    ''' <param name="Target">The target to which to copy.</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByVal Target As TagComparisonContainer)

        Dim which As ORBlock
        Dim NewBlock As ORBlock

        Target.ListType = ListType

        ' Target's old collection is replaced, not appended to; each block is copied through
        ' ORBlock.CopyTo, which copies its ANDItems and their nested groups in turn.
        Target.ORBlocks = New VB6.Collection
        For Each which In ORBlocks
            NewBlock = New ORBlock
            which.CopyTo(NewBlock)
            Target.ORBlocks.Add(NewBlock)
        Next

    End Sub

#End Region

#Region " Tag Comparison String Reader "

    ''' <summary>
    ''' Creates a comparison block set from a source declaration.
    ''' </summary>
    ''' <param name="SourceDeclaration">The source declaration from which to create this comparison.</param>
    ''' <remarks></remarks>
    Public Sub CreateFromSource(ByVal SourceDeclaration As String)

        Dim I As Integer
        Dim ListTypeName As String

        ' Clearing first means a rejected spec leaves an empty container with ListType Other, for
        ' which ComparisonIsTrue returns False.
        Clear()

        ' The search runs on a lowercased copy so " WHERE " also matches, while the slicing below
        ' uses the original text and keeps its case. I > 1 rejects a spec with nothing before "
        ' where ". Example: "Skills where cost = 5" gives I = 7, ListTypeName "Skills", and Mid
        ' from 14 yields "cost = 5", because " where " is seven characters long.
        I = InStr(SourceDeclaration.ToLower, " where ")
        If I > 1 Then
            ListTypeName = Left(SourceDeclaration, I).Trim
            SourceDeclaration = Mid(SourceDeclaration, I + 7).Trim

            ListType = GetListToUseFromName(ListTypeName)
        Else
            Notify("Improperly structured or defined tag selection spec. Spec not created. Line was: ", Priority.Red)
            Notify(SourceDeclaration, Priority.Blue)
            Exit Sub
        End If

        ORBlocks = BreakIntoBlocks(SourceDeclaration)

    End Sub
    Private Function BreakIntoBlocks(ByVal SourceDeclaration As String) As VB6.Collection

        Dim I As Integer
        Dim SubStr() As String
        Dim newORBlock As ORBlock
        Dim newORBlocks As New VB6.Collection

        ReDim SubStr(0)

        SubStr = ParseArray(SourceDeclaration, "|", ParserMatch.BracesParensQuotes)

        ' The loop reads elements 1 through UBound; each becomes one ORBlock whose ANDItems come
        ' from BreakIntoANDs.
        For I = 1 To UBound(SubStr)
            newORBlock = New ORBlock
            newORBlock.ANDItems = BreakIntoANDs(SubStr(I))
            newORBlocks.Add(newORBlock)
        Next

        Return newORBlocks

    End Function
    ''' <summary>
    ''' Each piece becomes one ANDItem: a piece starting with "(" recurses into BreakIntoBlocks, and
    ''' any other piece is split at spaces into tag, comparison and wanted value.
    ''' </summary>
    Private Function BreakIntoANDs(ByVal SourceDeclaration As String) As VB6.Collection

        Dim newANDItems As New VB6.Collection

        Dim SubStr() As String
        Dim I As Integer

        ReDim SubStr(0)

        SubStr = ParseArray(SourceDeclaration, ",&+", ParserMatch.BracesParensQuotes)

        For I = 1 To UBound(SubStr)
            ' no quotes allowed inside an and-string!
            RemoveQuotes(SubStr(I))
            RemoveBraces(SubStr(I))
        Next

        Dim newANDItem As ANDItem
        Dim LeftIndex As Integer
        Dim TagName As String
        Dim CompString As String
        For I = 1 To UBound(SubStr)
            newANDItem = New ANDItem
            If Left(SubStr(I), 1) = "(" Then
                ' is a block... recurse it
                CompString = SubStr(I)
                ' The opening parenthesis is dropped and PMatch2 locates its closing partner; when
                ' it returns 0 the remaining text is used whole. Example: "(a = 1 | b = 2)"
                ' becomes "a = 1 | b = 2" before recursing.
                CompString = Mid(CompString, 2)
                LeftIndex = PMatch2(CompString, MatchContainers.BracesParensQuotes)
                If LeftIndex <> 0 Then CompString = Left(CompString, LeftIndex - 1)
                newANDItem.ORBLocks = BreakIntoBlocks(CompString)
            Else
                'is a comparison... break it in two, check the ends for braces and quotes, then add.
                LeftIndex = InStr(SubStr(I), " ")
                ' The first space ends the tag name, and the rest, held in TagName, is split again
                ' at its first space into the comparison word and the wanted value, so a wanted
                ' value may itself contain spaces. Example: "cost >= 10" gives TagToCheck "cost",
                ' Comparison ">=", ValueWanted "10".
                If LeftIndex > 0 Then
                    CompString = Left(SubStr(I), LeftIndex).Trim
                    TagName = Mid(SubStr(I), LeftIndex).Trim

                    RemoveQuotes(CompString)
                    RemoveBraces(CompString)

                    newANDItem.TagToCheck = CompString.Trim
                    LeftIndex = InStr(TagName, " ")
                    If LeftIndex > 0 Then
                        CompString = Left(TagName, LeftIndex).Trim
                        TagName = Mid(TagName, LeftIndex).Trim
                        ' Comparison and ValueWanted are lowercased to match the lowercased tag
                        ' value in CompareANDItems; TagToCheck keeps its case.
                        newANDItem.Comparison = CompString.ToLower

                        TagName = TagName.ToLower
                        RemoveQuotes(TagName)
                        RemoveBraces(TagName)

                        newANDItem.ValueWanted = TagName
                    Else
                        Notify("Improperly structured or defined tag selection spec. Spec not created. Line was: ", Priority.Red)
                        Notify(SourceDeclaration, Priority.Blue)
                        ' A malformed piece is reported and skipped, but the remaining pieces are
                        ' still added, so the rest of the spec is still built.
                        Continue For
                    End If
                Else
                    Notify("Improperly structured or defined tag selection spec. Spec not created. Line was: ", Priority.Red)
                    Notify(SourceDeclaration, Priority.Blue)
                    Continue For
                End If
            End If

            newANDItems.Add(newANDItem)
        Next

        Return newANDItems
    End Function

#End Region

#Region " Tag Comparison Value Reader/Assessor "

    ''' <summary>
    ''' Checks when comparing a list of items to ensure that each OR block is true or false.
    ''' </summary>
    ''' <param name="TagOwner">The object owning the tag to check.</param>
    ''' <returns>True if the comparison succeeds.</returns>
    ''' <remarks></remarks>
    Public Function ComparisonIsTrue(ByVal TagOwner As ITaggedObject) As Boolean

        Return ComparisonIsTrue(TagOwner, ORBlocks)

    End Function
    ''' <summary>
    '''Checks when comparing a list of items to ensure that each OR block is true or false.
    ''' </summary>
    ''' <param name="TagOwner">The object owning the tag to check.</param>
    ''' <param name="orItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComparisonIsTrue(ByVal TagOwner As ITaggedObject, ByVal orItems As VB6.Collection) As Boolean

        Dim which As ORBlock
        Dim Passed As Boolean = False

        For Each which In orItems
            Passed = CompareANDItems(TagOwner, which.ANDItems)
            If Passed Then Exit For
        Next

        Return Passed
    End Function
    ''' <summary>
    ''' Every item must pass, and the loop stops at the first failure; an empty collection returns
    ''' False because Passed starts as False.
    ''' </summary>
    Private Function CompareANDItems(ByVal TagOwner As ITaggedObject, ByVal andItems As VB6.Collection) As Boolean

        Dim which As ANDItem
        Dim Passed As Boolean = False
        Dim TagValue As String = ""

        For Each which In andItems
            Passed = False
            If which.ORBLocks.Count = 0 Then
                ' The tag value is read through the owner's default indexer and lowercased; a
                ' value of "any" passes whatever the comparison, since no case below sets Passed
                ' back to False.
                TagValue = LCase(TagOwner(which.TagToCheck))
                ' this is where all the work gets done.
                If TagValue = "any" Then Passed = True

                ' All comparisons work on strings, not numbers, so with ValueWanted "10" a tag
                ' value of "9" passes ">" because "9" sorts after "1". A comparison word not
                ' listed here fails unless the tag value is "any".
                Select Case which.Comparison
                    Case "="
                        If TagValue = which.ValueWanted Then Passed = True
                    Case ">"
                        If TagValue > which.ValueWanted Then Passed = True
                    Case "<"
                        If TagValue < which.ValueWanted Then Passed = True
                    Case "<>"
                        If TagValue <> which.ValueWanted Then Passed = True
                    Case ">="
                        If TagValue >= which.ValueWanted Then Passed = True
                    Case "<="
                        If TagValue <= which.ValueWanted Then Passed = True
                    Case "is"
                        If TagValue = which.ValueWanted Then Passed = True
                    Case "isnot"
                        If TagValue <> which.ValueWanted Then Passed = True
                    Case "includes"
                        ' "includes" and "excludes" test for a substring, so a tag value "fire"
                        ' includes the wanted value "ire".
                        If InStr(1, TagValue, which.ValueWanted) > 0 Then Passed = True
                    Case "excludes"
                        If InStr(1, TagValue, which.ValueWanted) = 0 Then Passed = True
                    Case "listincludes"
                        If InCat(which.ValueWanted, TagValue) Then Passed = True
                    Case "listexcludes"
                        If Not InCat(which.ValueWanted, TagValue) Then Passed = True
                End Select
            Else
                ' A group item passes when any of its own ORBlocks passes, recursing to any depth.
                Passed = ComparisonIsTrue(TagOwner, which.ORBLocks)
            End If
            ' if ANY of them fail... stop!
            If Not Passed Then Exit For
        Next

        Return Passed

    End Function

#End Region

End Class

<System.Serializable()> Public Class ORBlock

    Public Property ANDItems() As New VB6.Collection

    Public Overrides Function ToString() As String

        Dim ANDItem As ANDItem
        Dim tStr As String = ""

        For Each ANDItem In ANDItems
            tStr &= ANDItem.ToString & " & "
        Next
        tStr = RemoveFromEnd(tStr, " & ", True)
        ToString = tStr

    End Function
    ''' <summary>
    ''' The level is handed unchanged to each ANDItem; only group items raise it for their nested
    ''' blocks.
    ''' </summary>
    Public Function ToBBCodeString(Optional ByVal Level As Integer = 0) As String

        Dim ANDItem As ANDItem
        Dim tStr As String = ""

        For Each ANDItem In ANDItems
            tStr &= ""
            tStr &= ANDItem.ToBBCodeString(Level)
            tStr &= " [color=red][b]&[/b][/color] "
        Next
        tStr = RemoveFromEnd(tStr, " [color=red][b]&[/b][/color] ", True)
        Return tStr

    End Function
    Public Sub CopyTo(ByVal Target As ORBlock)

        Dim which As ANDItem
        Dim NewANDBlock As ANDItem

        ' The target's collection is replaced with fresh ANDItem copies, so later edits to either
        ' block do not reach the other.
        Target.ANDItems = New VB6.Collection
        For Each which In ANDItems
            NewANDBlock = New ANDItem
            which.CopyTo(NewANDBlock)
            Target.ANDItems.Add(NewANDBlock)
        Next
    End Sub
End Class

<System.Serializable()> Public Class ANDItem

    Public Property TagToCheck() As String
    Public Property Comparison() As String
    Public Property ValueWanted() As String

    ''' <summary>
    ''' When this collection is non-empty the item is a group, and CompareANDItems and both
    ''' renderers ignore TagToCheck, Comparison and ValueWanted.
    ''' </summary>
    Public Property ORBLocks() As New VB6.Collection

    Public Overrides Function ToString() As String

        Dim ORBlock As ORBlock
        Dim tStr As String = ""

        If ORBLocks.Count > 0 Then
            For Each ORBlock In ORBLocks
                tStr &= ORBlock.ToString & " | "
            Next
            tStr = RemoveFromEnd(tStr, " | ", True)
            tStr = "(" & tStr & ")"
        Else
            ' A comparison item renders as tag, comparison word and value in braces, for example
            ' "cost >= {10}".
            tStr = TagToCheck
            tStr &= " " & Comparison
            tStr &= " {" & ValueWanted & "}"
        End If

        ToString = tStr

    End Function
    Public Function ToBBCodeString(Optional ByVal Level As Integer = 0) As String

        Dim Level1 As Integer
        Dim HexLuma As String
        Dim ORBlock As ORBlock
        Dim tStr As String = ""

        Level1 = Level
        ' Level is capped at 5 before the shade is computed, which gives two hex digits from 00 to
        ' 64: level 1 yields "14", level 3 yields "3C". Nested blocks still receive the uncapped
        ' Level + 1.
        If Level1 > 5 Then Level1 = 5
        HexLuma = (Level1 * 20).ToString("X2")

        If ORBLocks.Count > 0 Then
            For Each ORBlock In ORBLocks
                tStr &= "[hilite=&" & HexLuma & "000000]"
                tStr &= ORBlock.ToBBCodeString(Level + 1)
                tStr &= "[/hilite]"
                tStr &= " [color=red][b]|[/b][/color] "
            Next

            tStr = RemoveFromEnd(tStr, " [color=red][b]|[/b][/color] ", True)

            tStr = "[color=red][b]([/b][/color] " & tStr & " [color=red][b])[/b][/color]"
        Else
            tStr = "[color=blue]" & TagToCheck & "[/color]"
            tStr &= " " & Comparison
            tStr &= " {[color=blue]" & ValueWanted & "[/color]}"
        End If

        Return tStr

    End Function
    Public Sub CopyTo(ByVal Target As ANDItem)

        Dim which As ORBlock
        Dim NewORBlock As ORBlock

        Target.TagToCheck = TagToCheck
        Target.Comparison = Comparison
        Target.ValueWanted = ValueWanted

        ' The nested groups are rebuilt through ORBlock.CopyTo, so the copy is deep at every level
        ' of the tree.
        Target.ORBLocks = New VB6.Collection
        For Each which In ORBLocks
            NewORBlock = New ORBlock
            which.CopyTo(NewORBlock)
            Target.ORBLocks.Add(NewORBlock)
        Next

    End Sub
End Class
