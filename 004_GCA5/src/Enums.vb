''' <summary>
''' The program's views; each is the index of its page in tabUserView, and is saved as that number.
''' </summary>
Public Enum DisplayModes
    Compact = 0
    Classic = 1
    Sheet = 2
    Party = 3
End Enum

''' <summary>
''' What opens at start-up (saved as its number): nothing, a new character, or the last session.
''' </summary>
Public Enum StartupModes
    Empty = 0
    NewChar = 1
    Previous = 2
End Enum

''' <summary>
''' Where the logging pane sits (saved as its number).
''' </summary>
Public Enum LoggingPanePosition
    FormBottom = 0
    FormRight = 1
End Enum

''' <summary>
''' The weapon modes an attack box lists; a box's start-up mode is this number as text, and the
''' party card's two attack boxes are given it as their ItemType (100 and 101).
''' </summary>
Public Enum AttackType
    Melee = 100
    Ranged = 101
End Enum

''' <summary>
''' Colour scheme of the move box: the attribute colours (trait list 1), as its shell uses.
''' </summary>
Public Enum TraitBoxScheme
    CurrentScheme = TraitTypes.Stats
End Enum

''' <summary>
''' EngineConfig.ChildrenSortOrder: -1 descending, 0 none, 1 ascending.
''' </summary>
Public Enum ChildrenSortOption
    None = 0
End Enum

''' <summary>
''' Bits of GCACharacter.Flags that the program sets: RANDOMIZING is the bit the engine reads to
''' make choices at random (flagRandomized); SILENT keeps system messages out of message boxes.
''' </summary>
<Flags()> Public Enum GCACHARACTER_FLAGS
    RANDOMIZING = flagRandomized
    SILENT = &H200000
End Enum
