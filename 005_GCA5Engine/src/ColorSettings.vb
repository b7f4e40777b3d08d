' Holds a color scheme for character and library boxes as separate settings blocks: one character
' form block, twelve keyed character trait blocks, one extra character trait block, and one form
' block and one trait block for the library. The constructor builds and names every block, then
' fills them through SetDefaults; SetDarks refills the same blocks with a dark palette. Both
' palette methods set the library trait block first and copy it as the starting point for every
' other block, so that block must be filled before any copy is taken. CopyTo, SaveSettings,
' ReadSettings and AllSettingsBlockNames each walk the same blocks and pass the work to each
' block's own methods.
Imports System.Drawing

Public Class ColorSettings

    Public Property Name As String = ""
    Public CharacterFormColors As BoxSettingsForm
    ''' <summary>
    ''' Keyed 1 to 12 by the constructor. The palette methods index these keys directly, so every
    ''' one of them must be present.
    ''' </summary>
    Public CharacterTraitColors As Dictionary(Of Integer, BoxSettingsTraits)
    ''' <summary>
    ''' A single block kept outside the keyed dictionary, named in the constructor for traits that
    ''' have none of the twelve keys.
    ''' </summary>
    Public CharacterOtherTraitColors As BoxSettingsTraits
    Public LibraryFormColors As BoxSettingsForm
    Public LibraryTraitColors As BoxSettingsTraits

    ''' <summary>
    ''' Every block must exist before SetDefaults runs, because SetDefaults copies into each block
    ''' and indexes CharacterTraitColors by keys 1 to 12. Reordering these steps would raise a
    ''' null-reference or missing-key error.
    ''' </summary>
    Public Sub New()


        CharacterFormColors = New BoxSettingsForm
        CharacterFormColors.Name = "Character Colors - Forms"

        CharacterTraitColors = New Dictionary(Of Integer, BoxSettingsTraits)
        ' Each key's block name is "Character Colors - " followed by what ReturnLongListName gives
        ' for that key, so key 5 takes its suffix from ReturnLongListName(5).
        For TempCounter As Integer = 1 To 12
            CharacterTraitColors.Add(TempCounter, New BoxSettingsTraits)
            CharacterTraitColors(TempCounter).Name = "Character Colors - " & ReturnLongListName(TempCounter)
        Next

        CharacterOtherTraitColors = New BoxSettingsTraits
        CharacterOtherTraitColors.Name = "Character Colors - Other/Unknown/Unspecified Traits"

        LibraryFormColors = New BoxSettingsForm
        LibraryFormColors.Name = "Library Colors - Forms"

        LibraryTraitColors = New BoxSettingsTraits
        LibraryTraitColors.Name = "Library Colors - Traits"

        SetDefaults()

    End Sub

    ''' <summary>
    ''' Copies every block into an existing ColorSettings whose blocks are already built; TargetCopy
    ''' must not be Nothing. Each block's Name is assigned after its CopyTo, so the target ends up
    ''' with the source's block names whatever the block CopyTo itself transfers.
    ''' </summary>
    Public Sub CopyTo(ByVal TargetCopy As ColorSettings)

        CharacterFormColors.CopyTo(TargetCopy.CharacterFormColors)
        TargetCopy.CharacterFormColors.Name = CharacterFormColors.Name

        ' The target's keyed trait blocks are dropped and rebuilt from new objects. Afterwards the
        ' target has exactly the source's keys, no block object is shared between the two, and any
        ' key that only the target had is gone.
        TargetCopy.CharacterTraitColors.Clear()

        Dim TempTraits As BoxSettingsTraits
        For Each TempColor As KeyValuePair(Of Integer, BoxSettingsTraits) In CharacterTraitColors
            TempTraits = New BoxSettingsTraits
            TempColor.Value.CopyTo(TempTraits)
            TempTraits.Name = TempColor.Value.Name
            TargetCopy.CharacterTraitColors.Add(TempColor.Key, TempTraits)
        Next

        ' These remaining blocks are copied into the target's existing objects rather than
        ' replaced.
        CharacterOtherTraitColors.CopyTo(TargetCopy.CharacterOtherTraitColors)
        TargetCopy.CharacterOtherTraitColors.Name = CharacterOtherTraitColors.Name
        LibraryFormColors.CopyTo(TargetCopy.LibraryFormColors)
        TargetCopy.LibraryFormColors.Name = LibraryFormColors.Name
        LibraryTraitColors.CopyTo(TargetCopy.LibraryTraitColors)
        TargetCopy.LibraryTraitColors.Name = LibraryTraitColors.Name

    End Sub

    ''' <summary>
    ''' Rewrites the light palette over all blocks, overwriting any colors that were read or set
    ''' earlier. The library trait block is filled first because every other block starts as a copy
    ''' of it.
    ''' </summary>
    Public Sub SetDefaults()

        With LibraryTraitColors
            .BackColor = Color.White
            .BorderColor = Color.Gray
            .ForeColor = Color.Black
            .HeaderBackColor = Color.Gray
            .HeaderBorderColor = Color.White
            .HeaderForeColor = Color.White
            .TitleBackColor = Color.Transparent
            .TitleBorderColor = Color.Transparent
            .TitleForeColor = Color.White
            .SubTitleBackColor = Color.Transparent
            .SubTitleBorderColor = Color.White
            .SubTitleForeColor = Color.White
            .TraitBackColor = Color.White
            .TraitBorderColor = Color.White
            .TraitForeColor = Color.Black
            .AltTraitBackColor = Color.WhiteSmoke
            .AltTraitBorderColor = Color.WhiteSmoke
            .AltTraitForeColor = Color.Black
            .SelectedTraitBackColor = Color.ForestGreen
            .SelectedTraitBorderColor = Color.ForestGreen
            .SelectedTraitForeColor = Color.White
            .DirtyTraitBackColor = Color.Orange
            .DirtyTraitBorderColor = Color.DarkOrange
            .DirtyTraitForeColor = Color.Black
            .BonusTraitForeColor = Color.Blue
            .BonusHightlightedTraitForeColor = Color.Blue
            .HightlightedTraitForeColor = Color.Black
        End With

        ' The library form block starts as a copy of the finished library trait colors. Only its
        ' field, prompt, sub-header and workspace colors are then set here.
        LibraryTraitColors.CopyTo(LibraryFormColors)
        With LibraryFormColors
            .FieldBackColor = Color.White
            .FieldBorderColor = Color.Black
            .FieldForeColor = Color.Black
            .AltFieldBackColor = Color.White
            .AltFieldBorderColor = Color.Black
            .AltFieldForeColor = Color.Black
            .PromptBackColor = Color.White
            .PromptBorderColor = Color.Black
            .PromptForeColor = Color.Black
            .AltPromptBackColor = Color.White
            .AltPromptBorderColor = Color.Black
            .AltPromptForeColor = Color.Black
            .SubHeaderBackColor = Color.Gray
            .SubHeaderBorderColor = Color.Gray
            .SubHeaderForeColor = Color.White
            .WorkspaceBackColor = Color.WhiteSmoke
            .WorkspaceBackColorSpecial = Color.Azure
        End With

        ' TempColor holds a copy of the library trait colors as the common starting point. Each
        ' character block is reset from it before its accent colors are applied, so anything not
        ' overridden below, such as the selected, dirty and bonus colors, matches the library
        ' block.
        Dim TempColor As BoxSettingsTraits = New BoxSettingsTraits
        LibraryTraitColors.CopyTo(TempColor)
        For TempCounter As Integer = 1 To 12
            TempColor.CopyTo(CharacterTraitColors(TempCounter))
            ' Every key from 1 to 12 falls into exactly one case, and keys that share a case get
            ' identical colors. For example, keys 1, 2 and 3 all get a Maroon border and header
            ' with Linen alternate rows, while keys 8 and 12 both get Red with LavenderBlush.
            Select Case TempCounter
                Case 1, 2, 3
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Maroon
                        .HeaderBackColor = Color.Maroon
                        .AltTraitBackColor = Color.Linen
                        .AltTraitBorderColor = Color.Linen
                    End With
                Case 4, 5
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Blue
                        .HeaderBackColor = Color.Blue
                        .AltTraitBackColor = Color.AliceBlue
                        .AltTraitBorderColor = Color.AliceBlue
                    End With
                Case 6, 7
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Brown
                        .HeaderBackColor = Color.Brown
                        .AltTraitBackColor = Color.Linen
                        .AltTraitBorderColor = Color.Linen
                    End With
                Case 8, 12
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Red
                        .HeaderBackColor = Color.Red
                        .AltTraitBackColor = Color.LavenderBlush
                        .AltTraitBorderColor = Color.LavenderBlush
                    End With
                Case 9
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Purple
                        .HeaderBackColor = Color.Purple
                        .AltTraitBackColor = Color.FromArgb(255, 240, 255)   '255, 240, 255
                        .AltTraitBorderColor = Color.FromArgb(255, 240, 255)
                    End With
                Case 10
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.SaddleBrown
                        .HeaderBackColor = Color.SaddleBrown
                        .AltTraitBackColor = Color.OldLace
                        .AltTraitBorderColor = Color.OldLace
                    End With
                Case 11
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.DeepSkyBlue
                        .HeaderBackColor = Color.DeepSkyBlue
                        .AltTraitBackColor = Color.Azure
                        .AltTraitBorderColor = Color.Azure
                    End With
            End Select

        Next

        ' The extra block starts from the same base and gets Orange accents, which keeps traits
        ' outside the twelve keys visually apart from them.
        TempColor.CopyTo(CharacterOtherTraitColors)
        With CharacterOtherTraitColors
            .BorderColor = Color.Orange
            .HeaderBackColor = Color.Orange
            .AltTraitBackColor = Color.PapayaWhip
            .AltTraitBorderColor = Color.PapayaWhip
        End With

        ' The character form block starts from the trait base, then gets SlateGray header and
        ' title colors plus the form-only field, prompt, sub-header and workspace colors.
        TempColor.CopyTo(CharacterFormColors)
        With CharacterFormColors
            .BorderColor = Color.SlateGray
            .HeaderBackColor = Color.SlateGray
            .TitleBackColor = Color.SlateGray
            .TitleBorderColor = Color.SlateGray
            .SubTitleBackColor = Color.LightGray
            .SubTitleForeColor = Color.Black
            .FieldBackColor = Color.White
            .FieldBorderColor = Color.Black
            .FieldForeColor = Color.Black
            .AltFieldBackColor = Color.White
            .AltFieldBorderColor = Color.Black
            .AltFieldForeColor = Color.Black
            .PromptBackColor = Color.White
            .PromptBorderColor = Color.Black
            .PromptForeColor = Color.Black
            .AltPromptBackColor = Color.White
            .AltPromptBorderColor = Color.Black
            .AltPromptForeColor = Color.Black
            .SubHeaderBackColor = Color.LightGray
            .SubHeaderBorderColor = Color.LightGray
            .SubHeaderForeColor = Color.Black
            .WorkspaceBackColor = Color.WhiteSmoke
            .WorkspaceBackColorSpecial = Color.Azure
        End With

    End Sub

    ''' <summary>
    ''' Fills the same blocks in the same order as SetDefaults, but with a dark palette: DarkGray
    ''' backgrounds with white text for traits, fields and prompts. The selected, dirty and bonus
    ''' colors stay the same as in the light palette.
    ''' </summary>
    Public Sub SetDarks()

        With LibraryTraitColors
            .BackColor = Color.DarkGray
            .BorderColor = Color.Gray
            .ForeColor = Color.White
            .HeaderBackColor = Color.Gray
            .HeaderBorderColor = Color.White
            .HeaderForeColor = Color.White
            .TitleBackColor = Color.Transparent
            .TitleBorderColor = Color.Transparent
            .TitleForeColor = Color.White
            .SubTitleBackColor = Color.Transparent
            .SubTitleBorderColor = Color.White
            .SubTitleForeColor = Color.White
            .TraitBackColor = Color.DarkGray
            .TraitBorderColor = Color.DarkGray
            .TraitForeColor = Color.White
            .AltTraitBackColor = Color.Gray
            .AltTraitBorderColor = Color.Gray
            .AltTraitForeColor = Color.White
            .SelectedTraitBackColor = Color.ForestGreen
            .SelectedTraitBorderColor = Color.ForestGreen
            .SelectedTraitForeColor = Color.White
            .DirtyTraitBackColor = Color.Orange
            .DirtyTraitBorderColor = Color.DarkOrange
            .DirtyTraitForeColor = Color.Black
            .BonusTraitForeColor = Color.Blue
            .BonusHightlightedTraitForeColor = Color.Blue
            .HightlightedTraitForeColor = Color.Black
        End With

        ' As in SetDefaults, the library form block takes the library trait values before its own
        ' field and prompt colors are set.
        LibraryTraitColors.CopyTo(LibraryFormColors)
        With LibraryFormColors
            .FieldBackColor = Color.DarkGray
            .FieldBorderColor = Color.Black
            .FieldForeColor = Color.White
            .AltFieldBackColor = Color.DarkGray
            .AltFieldBorderColor = Color.Black
            .AltFieldForeColor = Color.White
            .PromptBackColor = Color.DarkGray
            .PromptBorderColor = Color.Black
            .PromptForeColor = Color.White
            .AltPromptBackColor = Color.DarkGray
            .AltPromptBorderColor = Color.Black
            .AltPromptForeColor = Color.White
            .SubHeaderBackColor = Color.DarkGray
            .SubHeaderBorderColor = Color.Gray
            .SubHeaderForeColor = Color.White
            .WorkspaceBackColor = Color.DarkGray
            .WorkspaceBackColorSpecial = Color.MidnightBlue
        End With

        Dim TempColor As BoxSettingsTraits = New BoxSettingsTraits
        LibraryTraitColors.CopyTo(TempColor)
        For TempCounter As Integer = 1 To 12
            TempColor.CopyTo(CharacterTraitColors(TempCounter))
            ' Unlike the light palette, each key's alternate rows use the key's accent color
            ' itself. For example, key 9 gets Purple for its border, header and alternate rows, so
            ' those rows show the accent against the DarkGray regular rows.
            Select Case TempCounter
                Case 1, 2, 3
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Maroon
                        .HeaderBackColor = Color.Maroon
                        .AltTraitBackColor = Color.Maroon
                        .AltTraitBorderColor = Color.Maroon
                    End With
                Case 4, 5
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Blue
                        .HeaderBackColor = Color.Blue
                        .AltTraitBackColor = Color.Blue
                        .AltTraitBorderColor = Color.Blue
                    End With
                Case 6, 7
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Brown
                        .HeaderBackColor = Color.Brown
                        .AltTraitBackColor = Color.Brown
                        .AltTraitBorderColor = Color.Brown
                    End With
                Case 8, 12
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Red
                        .HeaderBackColor = Color.Red
                        .AltTraitBackColor = Color.Red
                        .AltTraitBorderColor = Color.Red
                    End With
                Case 9
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.Purple
                        .HeaderBackColor = Color.Purple
                        .AltTraitBackColor = Color.Purple
                        .AltTraitBorderColor = Color.Purple
                    End With
                Case 10
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.SaddleBrown
                        .HeaderBackColor = Color.SaddleBrown
                        .AltTraitBackColor = Color.SaddleBrown
                        .AltTraitBorderColor = Color.SaddleBrown
                    End With
                Case 11
                    With CharacterTraitColors(TempCounter)
                        .BorderColor = Color.DeepSkyBlue
                        .HeaderBackColor = Color.DeepSkyBlue
                        .AltTraitBackColor = Color.DeepSkyBlue
                        .AltTraitBorderColor = Color.DeepSkyBlue
                    End With
            End Select

        Next

        ' The extra block again takes the shared base, with Orange used for both the accents and
        ' the alternate rows.
        TempColor.CopyTo(CharacterOtherTraitColors)
        With CharacterOtherTraitColors
            .BorderColor = Color.Orange
            .HeaderBackColor = Color.Orange
            .AltTraitBackColor = Color.Orange
            .AltTraitBorderColor = Color.Orange
        End With

        ' The character form keeps the light palette's SlateGray title, and its LightGray subtitle
        ' with black text. Its fields, prompts and sub-headers switch to the dark colors.
        TempColor.CopyTo(CharacterFormColors)
        With CharacterFormColors
            .BorderColor = Color.SlateGray
            .HeaderBackColor = Color.SlateGray
            .TitleBackColor = Color.SlateGray
            .TitleBorderColor = Color.SlateGray
            .SubTitleBackColor = Color.LightGray
            .SubTitleForeColor = Color.Black
            .FieldBackColor = Color.DarkGray
            .FieldBorderColor = Color.Black
            .FieldForeColor = Color.White
            .AltFieldBackColor = Color.DarkGray
            .AltFieldBorderColor = Color.Black
            .AltFieldForeColor = Color.White
            .PromptBackColor = Color.DarkGray
            .PromptBorderColor = Color.Black
            .PromptForeColor = Color.White
            .AltPromptBackColor = Color.DarkGray
            .AltPromptBorderColor = Color.Black
            .AltPromptForeColor = Color.White
            .SubHeaderBackColor = Color.DarkGray
            .SubHeaderBorderColor = Color.Gray
            .SubHeaderForeColor = Color.White
            .WorkspaceBackColor = Color.DarkGray
            .WorkspaceBackColorSpecial = Color.MidnightBlue
        End With


    End Sub

    ''' <summary>
    ''' Saves each block through that block's own SaveSettings, passing the same settings manager
    ''' and profile name to every block. ReadSettings follows the same order.
    ''' </summary>
    Public Overridable Sub SaveSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")

        CharacterFormColors.SaveSettings(UserSettings, ProfileName)
        Dim TempTraitData As BoxSettingsTraits
        ' Walks every key currently in the dictionary, so each keyed trait block is saved, not
        ' just a fixed twelve.
        For Each TempTrait As KeyValuePair(Of Integer, BoxSettingsTraits) In CharacterTraitColors
            TempTraitData = TempTrait.Value
            TempTraitData.SaveSettings(UserSettings, ProfileName)
        Next
        CharacterOtherTraitColors.SaveSettings(UserSettings, ProfileName)
        LibraryFormColors.SaveSettings(UserSettings, ProfileName)
        LibraryTraitColors.SaveSettings(UserSettings, ProfileName)

    End Sub

    ''' <summary>
    ''' Reads each block back through that block's own ReadSettings. Only keys already in
    ''' CharacterTraitColors are read and no key is created here, so the blocks must already be
    ''' built, as the constructor does.
    ''' </summary>
    Public Overridable Sub ReadSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")

        CharacterFormColors.ReadSettings(UserSettings, ProfileName)
        Dim TempTraitData As BoxSettingsTraits
        For Each TempTrait As KeyValuePair(Of Integer, BoxSettingsTraits) In CharacterTraitColors
            TempTraitData = TempTrait.Value
            TempTraitData.ReadSettings(UserSettings, ProfileName)
        Next
        CharacterOtherTraitColors.ReadSettings(UserSettings, ProfileName)
        LibraryFormColors.ReadSettings(UserSettings, ProfileName)
        LibraryTraitColors.ReadSettings(UserSettings, ProfileName)

    End Sub

    ''' <summary>
    ''' Returns every block's name, each stored under its lowercased name as the key. Collection.Add
    ''' throws on a repeated key and Collection keys ignore case, so two blocks whose names match,
    ''' even if only by case, make this fail. When all names differ the result has 16 entries: one
    ''' character form, twelve keyed traits, the extra block and two library blocks.
    ''' </summary>
    Public Function AllSettingsBlockNames() As Collection

        Dim TempList As Collection = New Collection
        TempList.Add(CharacterFormColors.Name, CharacterFormColors.Name.ToLower)
        For Each TempTraitData As BoxSettingsTraits In CharacterTraitColors.Values
            TempList.Add(TempTraitData.Name, TempTraitData.Name.ToLower)
        Next
        TempList.Add(CharacterOtherTraitColors.Name, CharacterOtherTraitColors.Name.ToLower)
        TempList.Add(LibraryFormColors.Name, LibraryFormColors.Name.ToLower)
        TempList.Add(LibraryTraitColors.Name, LibraryTraitColors.Name.ToLower)

        Return TempList

    End Function

End Class
