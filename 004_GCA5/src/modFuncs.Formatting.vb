Option Strict On
Imports System.Runtime.InteropServices
Imports GCA5Engine
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Drawing
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices.Marshal
Partial Public Module modFuncs

    Public Class AssemblyInfo
        Public Property AssemblyPath As String
        Public Property ClassName As String
        Public Property Version As String
    End Class


    Public Function FormatViewportColumnValue(Trait As GCA5Engine.GCATrait, Col As GCA5Engine.TraitViewportDisplayColumn) As String
        'When displaying in the trait viewport, looks to the TraitViewportDisplayColumn
        'object to see if it's tag data is specified to be formmated.  If so, incoming Trait.TagItem must be reformatted according to the
        'TraitViewportDisplayColumn's TagIsFormatted string.  If not, we just return tag as it exists.


        If Col.TagIsFormatted = False Then Return Trait.TagItem(Col.Tag)

        'otherwise, the Col.TagIsFormatted contains at least 2 items:
        'the first item is the string to be formatted by substituting in
        'the remaining item(s), where the second item is the Name of a
        'second Tag containing #format to appropriately format a second
        'and, optionally third, tag

        Dim TagItems() As String
        Dim FormatString As String = ""
        TagItems = GCA5Engine.modTools.ParseArray(Col.Tag, ",", GCA5Engine.ParserMatch.IgnoreStringsInQuotes)

        ' Items are read from index 1, so an upper bound of 0 leaves nothing to format.
        If UBound(TagItems) = 0 Then Return "<!>"
        If UBound(TagItems) = 1 Then
            'only a format tag is specified.
            Dim s As String = TagItems(1)
            Dim pos As Integer = InStr(s.ToLower, "#format")
            If pos > 0 Then Return FormattedNumericTag(Trait, s)
            Return "<!>"
        End If

        FormatString = TagItems(1)
        GCA5Engine.modTools.RemoveQuotes(FormatString)

        ' fmt(0) holds item 2, so four parsed items (bound 4) give fmt(0) to fmt(2).
        Dim fmt(UBound(TagItems) - 2) As String

        For i = 2 To UBound(TagItems)
            Dim s As String = ""
            Dim Item As String = TagItems(i)
            s = FormattedNumericTag(Trait, Item)
            fmt(i - 2) = s
        Next

        Return GCA5Engine.modHelperFunctions.FormatString(FormatString, fmt)


    End Function

    Public Function FormattedNumericTag(Trait As GCA5Engine.GCATrait, WantedTag As String) As String
        Dim s As String = ""

        Dim Formatstring As String = ""
        Dim FormatPos As Integer
        Dim TagContents As String = ""
        FormatPos = InStr(WantedTag.ToLower, "#format")

        If FormatPos > 0 Then
            'we need to return the TagItem formatted
            'with #format specification.
            Formatstring = Mid(WantedTag, FormatPos + 7).Trim
            GCA5Engine.modTools.RemoveQuotes(Formatstring)
            GCA5Engine.modTools.RemoveBraces(Formatstring)
            'WantedTag should be reset to a string value ending
            'just before formatpos:
            WantedTag = Left(WantedTag, FormatPos - 1).Trim
            TagContents = Trait.TagItem(WantedTag)
            ' Val yields 0 for an empty or non-numeric tag, so a missing tag shows as a formatted
            ' zero.
            s = Val(TagContents).ToString(Formatstring)
        Else
            s = Trait.TagItem(WantedTag)
        End If

        Return s
    End Function

    Public Sub ReorderMainWin(targetTrait As GCA5Engine.GCATrait, TraitsMoved As Collection, AllAttributes As GCA5Engine.SortedTraitCollection)
        'adjusts traits' "mainwin" attributes so that TraitsMoved are situated just below targettrait
        'AllAttributes is all the attributes (available via Chartypage.traits)
        Dim mainwinOfTargetTrait As Integer
        Dim CurTraitMainWin As Integer = 0
        Dim NewMainWin As Integer

        Dim Tr As GCA5Engine.GCATrait
        Dim i As Integer
        Dim SortedAttributes As GCA5Engine.SortedTraitCollection
        Dim NumToMove As Integer = TraitsMoved.Count
        If NumToMove = 0 Then Exit Sub

        mainwinOfTargetTrait = CInt(Val(targetTrait.TagItem("mainwin")))
        'clear the mainwin value for TraitsMoved
        For Each Tr In TraitsMoved
            ' Placeholder only. The final loop overwrites every moved trait, and the filter below
            ' skips them by key.
            Tr.TagItem("mainwin") = "-999"
        Next

        'create first sorted attributes list by mainwin attributes>targettrait.mainwin
        'then, renumber mainwin to fill the gap left by un-assigning
        'mainwin from TraitsMoved attributes.
        SortedAttributes = New GCA5Engine.SortedTraitCollection
        For Each Tr In AllAttributes
            If Tr.TagItem("mainwin") <> "" AndAlso TraitsMoved.Contains(Tr.CollectionKey) = False Then
                CurTraitMainWin = CInt(Val(Tr.TagItem("mainwin")))
                If CurTraitMainWin >= mainwinOfTargetTrait Then SortedAttributes.Add(Tr)
            End If
        Next
        ' The sort must happen before renumbering, because numbers are handed out in OrderedItem
        ' sequence.
        SortedAttributes.OrderBy("mainwin+#")
        SortedAttributes.OrderItems()

        ' Moved traits take the numbers from the target's value upward, so the remaining traits
        ' start just after that block. With a target of 5 and 3 moved traits, the moved ones get
        ' 5, 6 and 7, and the next trait gets 8. The target's own value meets the >= test, so the
        ' target is renumbered after the block.
        NewMainWin = mainwinOfTargetTrait + NumToMove - 1
        For i = 1 To SortedAttributes.Count

            Tr = SortedAttributes.OrderedItem(i)
            NewMainWin = NewMainWin + 1
            Tr.TagItem("mainwin") = NewMainWin.ToString
        Next

        'Finally, assign consecutive trait.mainwin values to TraitsMoved
        CurTraitMainWin = mainwinOfTargetTrait
        ' The moved traits are numbered in the collection's own order, not their old display
        ' order.
        For Each Tr In TraitsMoved

            Tr.TagItem("mainwin") = CurTraitMainWin.ToString
            CurTraitMainWin = CurTraitMainWin + 1
        Next

    End Sub

    Public Function GetResourceImage(resourcename As String) As Bitmap
        'retrieves an image from resources, given the resource name. Returns Nothing if not found, or not an image.


        Dim obj As Object
        obj = My.Resources.ResourceManager.GetObject(resourcename)
        If TypeOf obj Is Image OrElse TypeOf obj Is Bitmap Then
            Return CType(obj, Bitmap)
        Else
            Return Nothing
        End If
    End Function

    Public Sub GetScaledValues(OriginalValue As Double, OriginalUnits As String, ByRef NewValue As Double, ByRef NewUnits As String)
        NewValue = OriginalValue
        NewUnits = OriginalUnits
        ' Units are trimmed and case-insensitive. Unknown units come back unchanged.
        Select Case OriginalUnits.Trim.ToLower
            Case "lb", "lbs"
                If NewValue < 10000 Then Exit Sub
                ' This uses 2000 lb per ton, so 50,000 lb becomes 25 t, and 30,000,000 lb becomes
                ' 15,000 t and then 15 Kt.
                NewValue = NewValue / 2000
                NewUnits = "t"
                If NewValue < 10000 Then Exit Sub
                NewValue = NewValue / 1000
                NewUnits = "Kt"
                If NewValue < 1000 Then Exit Sub
                NewValue = NewValue / 1000
                NewUnits = "Mt"
            Case "kg"
                If NewValue < 10000 Then Exit Sub
                ' This uses 1000 kg per ton. Tons stay below 10,000 and kilotons below 1000 before
                ' the next step up.
                NewValue = NewValue / 1000
                NewUnits = "t"
                If NewValue < 10000 Then Exit Sub
                NewValue = NewValue / 1000
                NewUnits = "Kt"
                If NewValue < 1000 Then Exit Sub
                NewValue = NewValue / 1000
                NewUnits = "Mt"
            Case Else
                Exit Sub
        End Select
    End Sub

End Module
