''' <summary>
''' The engine's enumerations. Where a member shares the value of another one it is a second
''' name for the same thing (the main program uses these names too).
''' </summary>

''' <summary>
''' Colour of a log line: None is black, then red, green, blue and orange (the same five as
''' 002's manifest enum). The other names are the program's names for those colours.
''' </summary>
Public Enum Priority
    None = 0
    Red = 1
    Green = 2
    Blue = 3
    Orange = 4
    Critical = Red
    [Error] = Red
    Alert = Red
    Attention = Red
    Unexpected = Red
    ProgrammerMistake = Red
    Message = Red
    High = Green
    PriorityHigh = Green
    Success = Green
    Normal = Blue
    Medium = Blue
    Med = Blue
    Others = Blue
    Heading = Blue
    Big = Blue
    Low = Orange
    PriorityLow = Orange
    Warning = Orange
    Instructions = Orange
    Informational = None
    Information = None
    Info = None
    Informative = None
    Verbose_Info = None
    Debug = None
    Noise = None
    Console = None
    Standard = None
End Enum

''' <summary>
''' Trait list numbers, the same as the list constants in modConstants (Stats = 1 ...
''' Packages/Templates = 12). 0 is no list, or every list.
''' </summary>
Public Enum TraitTypes
    None = 0
    Other = 0
    All = 0
    NoType = 0
    Undefined = 0
    Unspecified = 0
    Generic = 0
    Modifiers = 0
    Stats = 1
    Attributes = 1
    Attribute = 1
    attrib = 1
    iCharacterAttribute = 1
    Languages = 2
    Language = 2
    Cultures = 3
    Culture = 3
    Ads = 4
    Advantages = 4
    Advantage = 4
    ADV = 4
    Ability_Adv = 4
    iAdvantage = 4
    Power = 4
    Patron = 4
    Meta = 4
    Organization = 4
    Perks = 5
    Perk = 5
    Disads = 6
    Disadvantages = 6
    Disadvantage = 6
    ControlledDisadvantage = 6
    iDisadvantage = 6
    Quirks = 7
    Quirk = 7
    Features = 8
    Feature = 8
    Skills = 9
    Skill = 9
    iSkill = 9
    Technique = 9
    Spells = 10
    Spell = 10
    iSpell = 10
    Equipment = 11
    Armor = 11
    Shield = 11
    Weapon = 11
    Protection = 11
    ProtectionBodyImage = 11
    Loadout = 11
    Plugin = 11
    Active = 11
    iEquipment = 11
    ' Not other names for iEquipment: the edit area tells the three apart.
    iMelee = 16
    iRanged = 17
    Packages = 12
    Templates = 12
    Template = 12
    iTemplateTrait = 12
    SheetTraitList = 12
    Heading = 13
    CharacterCategory = 14
    ClassBonusItem = 15
End Enum

''' <summary>
''' Which bracket pairs a parse treats as opaque; tested with And, so they combine.
''' </summary>
<Flags()> Public Enum ParserMatch
    None = 0
    Quotes = 1
    Parens = 2
    Braces = 4
    Brackets = 8
    QuotesParens = Quotes Or Parens
    QuotesBraces = Quotes Or Braces
    BracesParens = Braces Or Parens
    BracesParensQuotes = Braces Or Parens Or Quotes
    Standard = BracesParensQuotes
    [Default] = BracesParensQuotes
    Phrase = Quotes
    IgnoreStringsInQuotes = Quotes
    CommaOutsideQuotes = Quotes
    CaseInsensitive = None
    AND_CONDITION = Braces
End Enum

<Flags()> Public Enum MatchContainers
    None = 0
    Quotes = 1
    Parens = 2
    Braces = 4
    Brackets = 8
    SquareBrackets = Brackets
    ''' <summary>As a Matchup: count square brackets only, so nested [ ] blocks match; the rest is plain text.</summary>
    Ignore = Brackets
    QuotesBraces = Quotes Or Braces
    BracesParensQuotes = Braces Or Parens Or Quotes
End Enum

Public Enum OptionType
    Undefined = 0
    Box = 1
    Caption = 2
    Color = 3
    Font = 4
    Header = 5
    List = 6
    ListArray = 7
    ListFlag = 8
    ListNumber = 9
    ListOrdered = 10
    ListSelectedOrdered = 11
    Text = 12
    TrueFalse = 13
    Var = 14
    YesNo = 15
    Special = 16
    SpecialAdvantageData = 17
    PlugIn = 18
    oBlock = Box
    MiserBox = Box
    oCaption = Caption
    Label = Caption
    StaticText = Caption
    Display = Caption
    oColor = Color
    vbColor = Color
    oFont = Font
    vbFont = Font
    oHeader = Header
    Heading = Header
    oList = List
    SimpleListBox = List
    vbStringList_1Based = List
    oListArray = ListArray
    ArrayList = ListArray
    vbListBoolean_1Based = ListArray
    vbLongBoolean = TrueFalse
    oListFlag = ListFlag
    vbULong = ListFlag
    oListNumber = ListNumber
    ListBoxNumbered = ListNumber
    vbInteger = ListNumber
    oListOrdered = ListOrdered
    OrderedListBox = ListOrdered
    vbStringListAllowEmptyEntry_ZeroBased = ListOrdered
    oListSelectedOrdered = ListSelectedOrdered
    SelectedOrdered = ListSelectedOrdered
    oText = Text
    vbString = Text
    vbLongText = Text
    oTrueFalse = TrueFalse
    TrueFalseBox = TrueFalse
    [Boolean] = TrueFalse
    Bool = TrueFalse
    vbBoolean = YesNo
    oCheckbox = YesNo
    OnOffBox = YesNo
End Enum

''' <summary>
''' Kind of file, which picks its system and user folders (ReturnSysAndUserFolders).
''' </summary>
Public Enum DFTypes
    ANY = 0
    fCharacter = 1
    fDatafile = 2
    fDataSet = 3
    fFastLoadFile = 4
    fINIFile = 5
    fImage = 6
    fPlugin = 7
    kGCACharFile = fCharacter
    UserPDF = fCharacter
    BookUserFolder = fDatafile
    DF_USER_BOOK = fDatafile
    [Lib] = fDataSet
    DF_USER_LIBRARY = fDataSet
    PartsImage = fImage
    dfDirectory = fPlugin
End Enum

Public Enum UserOrSysTypes
    tSysOnly = 1
    tUserOnly = 2
    SYS = tSysOnly
    SystemFile = tSysOnly
    Sys_Files = tSysOnly
    User = tUserOnly
End Enum

Public Enum SettingTypes
    StringType
    IntegerType
    UnsignedLongType
    SingleType
    BooleanType
    ColorType
    FontType
    PointType
    SizeType
    CommentType
End Enum

''' <summary>
''' Saved by member name (TraitListGroupingOptions.XMLWrite), so no member may share a value.
''' </summary>
Public Enum TraitGroupingType
    None = 0
    ByCategory = 1
    ByTag = 2
End Enum

''' <summary>
''' Saved by member name (TraitViewportSettings.XMLWrite), so no member may share a value.
''' </summary>
Public Enum ViewportGroupingType
    None = 0
    ByCategory = 1
    ByTag = 2
End Enum

Public Enum FootnoteMarkerStyle
    Numeric
    Alpha
    Symbol
End Enum

Public Enum FootnoteEnclosureStyle
    None
    Parens
    Brackets
    Braces
End Enum

''' <summary>
''' The buttons a trait viewport row can show.
''' </summary>
Public Enum FOType
    Unchanged = 0
    Plus = 1
    Decrement = 2
    Edit = 3
    Delete = 4
    ExpandAll = 5
    CollapseAll = 6
    Minus = Decrement
    Editor = Edit
    Modify = Edit
    Del = Delete
End Enum

''' <summary>
''' Index in the field object builder's alignment list: inside left, outside left, inside right,
''' outside right (the last one, OutsideEndOfColumn).
''' </summary>
Public Enum FOColumnAlignment
    InsideColumnLeft = 0
    InsideBeginningOfColumn = 0
    OutsideEndOfColumn = 3
End Enum

Public Enum TargetStatus
    Unknown
    Actual
    [Virtual]
End Enum

Public Enum TagGroups
    Unknown
    Calculated
    Editable
    Managed
    Standard
    UserDefined
End Enum

''' <summary>
''' Same values as System.Windows.Forms.DockStyle.
''' </summary>
Public Enum PanelDockStyle
    None = 0
    Top = 1
    Bottom = 2
    Left = 3
    Right = 4
    Fill = 5
End Enum

Public Enum EdgeAlign
    Inside
End Enum

''' <summary>
''' What a field on a sheet does when used.
''' </summary>
Public Enum SheetAction
    Button
    ButtonTest
    PermanentButton
    PermanentButtonTest
    EditTrait
    DeleteTrait
    IncreaseTrait
    DecrementTrait
    ExpandCollapseTrait
    ShowModsTrait
    LevelTextBox
    ScoreTextBox
    TagItemTextBox
    TagItemRichTextBox
    SplitPanel
    ExperienceLevel
End Enum

''' <summary>
''' Stored as its number in the GM console files (GMConsole.XMLWrite).
''' </summary>
Public Enum ConsoleBlockType
    TraitList = 0
    ' The default card's attribute and adjustment blocks (GMConsoleManager) are the ones the card
    ' builder shows (PartyConsoleCharacterBlock).
    Attributes = 4
    History = 2
    Adjustments = 5
    CharSheetAttributes = 4
    CharSheetAdjustments = 5
    CharSheetRollHistory = 6
    Attributes2Col = 7
    Protection = 8
    Movement = 9
End Enum

Public Enum BonusClassAffects
    Levels
    Points
End Enum

Public Enum BestWorstAny
    Any
    Best
    Worst
End Enum

''' <summary>
''' Bonus types as numbered by Bonus.Parse: 1 and 3 add, 2 and 4 multiply.
''' </summary>
Public Enum BonusTypes
    Adder = 1
    Multiplier = 2
    StringAdder = 3
    StringMultiplier = 4
End Enum

Public Enum BonusSubType
    ConditionalPlus = 1
    ConditionalMult = 2
    ConditionalSysPlus = 3
    ConditionalSysMult = 4
End Enum

''' <summary>
''' Error codes of GroupedList, numbered as in SortedSystemTraitCollection.
''' </summary>
Public Enum ErrNum
    [Nothing] = 0
    AlreadyPresent = 1
    ItemNotFound = 5
    TargetNotFound = 6
End Enum

''' <summary>
''' Error codes of the sorted collections: callers test ErrorCode = 1 for a duplicate.
''' </summary>
Public Enum ErrorCodes
    NoError = 0
    ItemAlreadyPresent = 1
    ItemNotFound = 5
    OutOfBounds = 9
End Enum

''' <summary>
''' Character flag bits; &amp;H10000 is taken by flagRandomized.
''' </summary>
<Flags()> Public Enum GCAFlags
    IsBeingCalculated = &H20000
End Enum

''' <summary>
''' The range of trait lists (1 to 12) that viewports group.
''' </summary>
Public Enum GCATraitType
    Trait = 1
    Technique = 12
End Enum

Public Enum GearType
    Item = 11
End Enum

''' <summary>
''' The trait list numbers (TraitTypes) that SystemTrait tells apart by its ItemType.
''' </summary>
Public Enum ItemListTraitType
    Nil = 0
    Skills = 9
    Spells = 10
    Weapons = 11
End Enum

''' <summary>
''' The trait list number (TraitTypes) that each data file section gives its items.
''' </summary>
Public Enum ItemTypes
    everything = 0
    Stat = 1
    TA = 2
    Setting = 3
    Advantage = 4
    Vantage = 5
    Disad = 6
    Quirk = 7
    Attribute = 8
    Skill = 9
    Technique = 9
    Spell = 10
    Equipment = 11
    GearItems = 11
    PT = 12
End Enum

''' <summary>
''' Data file section codes (GCALibrary's InNow) that hold traits: 1 advantages, 2 disadvantages,
''' 3 quirks, 4 perks, 5 skills, 6 spells, 12 attributes, 13 equipment, 18 templates,
''' 21 cultures, 22 languages, 26 features.
''' </summary>
Public Enum MyItemTypes
    inAdvantages = 1
    inDisads = 2
    inQuirks = 3
    inVantages = 4
    inSkills = 5
    inSpells = 6
    inStats = 12
    inEquipment = 13
    inPTs = 18
    inSettings = 21
    inTAs = 22
    inAttributes = 26
End Enum

Public Enum ListTypes
    Attributes = 1
    Languages = 2
    Cultures = 3
    Advantages = 4
    Perks = 5
    Disadvantages = 6
    Quirks = 7
    Features = 8
    Skills = 9
    Spells = 10
    Equipment = 11
    Templates = 12
End Enum

Public Enum LibraryItemType
    Traits
    Modifiers
End Enum

Public Enum SkippingToWhat
    NextElse
    NextEndIf
End Enum

''' <summary>
''' Bonus.TargetType 0 is the character (ClearBonusAffectsLinks tests TraitTypes.None).
''' </summary>
Public Enum TargetTypes
    Character = 0
End Enum

Partial Public Class Bonus
    ''' <summary>
    ''' Values of BonusType as Bonus.Parse sets them.
    ''' </summary>
    Public Enum BonusTypeConstants
        BTAdditiveBonus = 1
        BTMultiplicativeBonus = 2
        BTTempAdditiveBonus = 3
        BTTempMultiplicativeBonus = 4
    End Enum
End Class

Partial Public Class GCAModifier
    ''' <summary>
    ''' The character's lists by number (RefreshList, Count, Cost); DollarCost is equipment.
    ''' </summary>
    Public Enum modSources
        Stats = 1
        Languages = 2
        Cultures = 3
        Ads = 4
        Perks = 5
        Disads = 6
        Quirks = 7
        Features = 8
        Skills = 9
        Spells = 10
        DollarCost = 11
        Packages = 12
    End Enum
End Class

''' <summary>
''' Bonus.BonusType values: 1 and 3 add, 2 and 4 multiply (as Bonus.Parse numbers them).
''' </summary>
Public Enum BonusType
    Modifier = 1
    MultModifier = 2
    Leveled = 3
    MultLeveled = 4
End Enum

''' <summary>
''' Trait list numbers that ReturnListDisplayCost tells apart; flaws and combined quirks have no
''' list of their own, so no trait carries their (negative) numbers.
''' </summary>
Public Enum ItemType
    QuirkCom = -2
    Flaw = -1
    Advantage = 4
    Equipment = 11
End Enum
