Partial Public Class usrClassicTraitLists

    ''' <summary>
    ''' Reloads both lists for the current character and list type: the library list first, then the
    ''' character's own traits.
    ''' </summary>
    Public Sub Rebuild()
        ReBuildListItems()
        ReBuildCharItems()
    End Sub

End Class
