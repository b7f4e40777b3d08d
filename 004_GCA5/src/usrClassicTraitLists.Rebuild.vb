Partial Public Class usrClassicTraitLists

    ''' <summary>
    ''' Reloads both lists for the current character and list type: the columns and captions of both
    ''' lists for that type, then the library list, then the character's own traits.
    ''' </summary>
    Public Sub Rebuild()
        ResetCharacterTraitsListSizes(MyCurrentListType, LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstCharList)
        ResetCharacterTraitsListSubHeads(MyCharacter, MyCurrentListType, CharSubHeads, CharSortFields, lstCharList)
        ResetLibraryTraitsListSizes(MyCurrentListType, LineHeight, SysColLefts, SysColWidths, ellipsisWidth, lstSysList)
        ResetHeaderColumnInfo()
        ReBuildListItems()
        ReBuildCharItems()
    End Sub

End Class
