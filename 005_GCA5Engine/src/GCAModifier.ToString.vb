Partial Public Class GCAModifier

    ''' <summary>
    ''' Modifiers owned by a character show their caption with value; other owners show name and
    ''' cost.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Return a string that represents the current object.
        If Owner IsNot Nothing Then
            If TypeOf (Owner) Is GCACharacter Then
                Return Caption(True)
            End If
            Return FullName & ", Cost " & TagItem("cost")
        End If
        Return "GCA Modifier object"
    End Function

End Class
