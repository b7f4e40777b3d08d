Imports GCA5Engine

''' <summary>
''' The lines of the plain text sheet: a character's name, player and points, then each trait list
''' with its visible traits (attributes, skills and spells with their score, equipment with its count)
''' and their points (left out when ShowPoints is False). Each line comes with its trait, or Nothing for a heading.
''' </summary>
Friend Module SheetText

    Public Function Characters(ByVal Party As Party) As List(Of GCACharacter)
        Dim Result As New List(Of GCACharacter)
        If Party.Characters IsNot Nothing Then
            For Each c As GCACharacter In Party.Characters
                Result.Add(c)
            Next
        End If
        If Result.Count = 0 AndAlso Party.Current IsNot Nothing Then Result.Add(Party.Current)
        Return Result
    End Function

    Public Function Lines(ByVal c As GCACharacter, Optional ByVal ShowPoints As Boolean = True) As List(Of KeyValuePair(Of String, GCATrait))
        Dim Result As New List(Of KeyValuePair(Of String, GCATrait))
        Result.Add(New KeyValuePair(Of String, GCATrait)(c.Name, Nothing))
        Result.Add(New KeyValuePair(Of String, GCATrait)("Player: " & c.Player, Nothing))
        Result.Add(New KeyValuePair(Of String, GCATrait)("Points: " & c.TotalPoints & " (unspent " & c.UnspentPoints & ")", Nothing))
        For ListNum As Integer = TraitTypes.Stats To TraitTypes.Templates
            Dim Heading As Boolean = False
            For Each t As GCATrait In c.ItemsByType(ListNum)
                If t.TagItem("hide") <> "" Then Continue For
                If Not Heading Then
                    Result.Add(New KeyValuePair(Of String, GCATrait)("", Nothing))
                    Result.Add(New KeyValuePair(Of String, GCATrait)(ReturnListNameNew(ListNum), Nothing))
                    Heading = True
                End If
                Dim Text As String = t.DisplayName
                Dim Points As String = If(ShowPoints, " [" & t.Points & "]", "")
                Select Case ListNum
                    Case TraitTypes.Stats, TraitTypes.Skills, TraitTypes.Spells
                        Text &= " " & t.DisplayScore & Points
                    Case TraitTypes.Equipment
                        If t.DisplayScore <> "" Then Text = t.DisplayScore & " x " & Text
                    Case Else
                        Text &= Points
                End Select
                Result.Add(New KeyValuePair(Of String, GCATrait)("  " & Text, t))
            Next
        Next
        Return Result
    End Function

End Module
