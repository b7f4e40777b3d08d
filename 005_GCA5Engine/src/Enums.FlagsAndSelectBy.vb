''' <summary>
''' Bits of GCACharacter.Flags that the main program reads (see the list in GCACharacter.Variables.vb).
''' </summary>
<Flags()> Public Enum CharacterFlags
    ''' <summary>Set when a character is read from a GCA4 file, so the program resyncs it.</summary>
    kJustLoaded = FlagJustLoadedFromGCA4
End Enum

Partial Public Class GCACharacter
    ''' <summary>
    ''' Bits of Flags while traits are being added.
    ''' </summary>
    <Flags()> Public Enum AddItemFlags
        AddItemFromTreeList = &H40000
        TemplatePrereqs = &H80000
    End Enum
End Class

Partial Public Class DialogOptions_Choose
    ''' <summary>
    ''' Values of SelectByNumberOrByCost (1 by number, as GCACharacter sets it).
    ''' </summary>
    Public Enum SelectBy
        Number = 1
    End Enum
End Class
