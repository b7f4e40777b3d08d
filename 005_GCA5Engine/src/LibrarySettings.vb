' Holds one library's rule settings, each paired with a _SetByFile string, and moves them between
' a user ConfigEngine, other LibrarySettings instances and a line-per-value fast file. An instance
' starts from the property initializers, from a ConfigEngine's values, or as a copy of another
' instance, while CopyTo overwrites an existing instance instead of creating one. WriteToFastFile
' emits a version line followed by the values, and ReadFromFastFile consumes lines in exactly that
' order, so the two methods must always change together.
Option Explicit On
Imports Utilities
#If DEBUG Then
#Else
Imports GCA5
Imports GCA5.Utilities
#End If

''' <summary>
''' Marked serializable so the runtime's serializers can persist an instance directly; all of its
''' state is in Integer, Boolean and String auto-properties.
''' </summary>
<Serializable()>
Public Class LibrarySettings
    ''' <summary>
    ''' Written as the first line of every fast file; ReadFromFastFile reads that line before any
    ''' setting, so it must stay first to keep the following lines aligned.
    ''' </summary>
    Private Const FastFileVersion As Integer = 524
    ''' <summary>
    ''' The initializer values here and below are what the parameterless constructor leaves in
    ''' place; the ConfigEngine constructor overwrites every one of them, forcing CampaignName to
    ''' empty.
    ''' </summary>
    Public Property CampaignName As String = ""
    ''' <summary>
    ''' Kept as text rather than a number, and written to and read from the fast file unchanged,
    ''' with no conversion in either direction.
    ''' </summary>
    Public Property DefaultTL As String = "3"
    Public Property BasePoints As Integer = 150
    ''' <summary>
    ''' Negative point limits; the Has flags below are stored separately, so a limit value is kept
    ''' and saved even while its flag is False.
    ''' </summary>
    Public Property DisadLimit As Integer = -75
    Public Property QuirkLimit As Integer = -5
    Public Property HasDisadLimit As Boolean = True
    Public Property HasQuirkLimit As Boolean = True
    Public Property RuleOf As Integer = 20
    Public Property GlobalRuleOf As Boolean = False
    Public Property UseDiceAddsConversion As Boolean = False
    Public Property ModMultPercents As Boolean = False
    Public Property AllowNonIQOptSpecs As Boolean = False
    Public Property ModMaxNegPercentLimit As Integer = -80
    Public Property NoDefaultLevelDiscount As Boolean = True
    Public Property FlagOverspentSkills As Boolean = True
    Public Property ApplyDBToActiveDefenses As Boolean = False
    Public Property ShowBreak As Boolean = False
    Public Property ShowMalf As Boolean = False
    Public Property ShowLC As Boolean = False
    Public Property AllowStackingFortify As Boolean = False
    Public Property AllowStackingDeflect As Boolean = False
    Public Property AllowHalfPointSpells As Boolean = False

    ''' <summary>
    ''' Integer and String settings kept for six categories (stats, ads, skills, spells, equipment,
    ''' maneuvers); this class only stores, copies and serializes them, and none of them has a
    ''' _SetByFile partner.
    ''' </summary>
    Public Property NeedsDefaultLevelStats As Integer = 1
    Public Property NeedsDefaultLevelAds As Integer = 1
    Public Property NeedsDefaultLevelSkills As Integer = 1
    Public Property NeedsDefaultLevelSpells As Integer = 1
    Public Property NeedsDefaultLevelEquipment As Integer = 1
    Public Property NeedsDefaultLevelManeuvers As Integer = 1

    Public Property NeedsDefaultValueStats As String = "score"
    Public Property NeedsDefaultValueAds As String = "level"
    Public Property NeedsDefaultValueSkills As String = "baseapppoints"
    Public Property NeedsDefaultValueSpells As String = "baseapppoints"
    Public Property NeedsDefaultValueEquipment As String = "count"
    Public Property NeedsDefaultValueManeuvers As String = "level"

    ''' <summary>
    ''' One string for each setting from CampaignName to ShowLC, 22 in all; nothing in this class
    ''' interprets them, it only copies them and writes and reads them as whole fast file lines.
    ''' </summary>
    Public Property CampaignName_SetByFile As String = ""
    Public Property DefaultTL_SetByFile As String = ""
    Public Property BasePoints_SetByFile As String = ""
    Public Property DisadLimit_SetByFile As String = ""
    Public Property QuirkLimit_SetByFile As String = ""
    Public Property HasDisadLimit_SetByFile As String = ""
    Public Property HasQuirkLimit_SetByFile As String = ""
    Public Property RuleOf_SetByFile As String = ""
    Public Property GlobalRuleOf_SetByFile As String = ""
    Public Property UseDiceAddsConversion_SetByFile As String = ""
    Public Property ModMultPercents_SetByFile As String = ""
    Public Property AllowNonIQOptSpecs_SetByFile As String = ""
    Public Property ModMaxNegPercentLimit_SetByFile As String = ""
    Public Property NoDefaultLevelDiscount_SetByFile As String = ""
    Public Property FlagOverspentSkills_SetByFile As String = ""
    Public Property ApplyDBToActiveDefenses_SetByFile As String = ""
    Public Property AllowStackingFortify_SetByFile As String = ""
    Public Property AllowStackingDeflect_SetByFile As String = ""
    Public Property AllowHalfPointSpells_SetByFile As String = ""
    Public Property ShowBreak_SetByFile As String = ""
    Public Property ShowMalf_SetByFile As String = ""
    Public Property ShowLC_SetByFile As String = ""

    ''' <summary>
    ''' Leaves every property at its declared initializer.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Seeds a new library from the user's ConfigEngine values; UserSettings must not be Nothing,
    ''' because its members are read at once.
    ''' </summary>
    Public Sub New(UserSettings As ConfigEngine)
        ' The campaign name is not taken from the user settings, so a library built this way
        ' always starts with an empty name.
        CampaignName = ""
        DefaultTL = UserSettings.DefaultTL
        BasePoints = UserSettings.BasePoints
        DisadLimit = UserSettings.DisadLimit
        QuirkLimit = UserSettings.QuirkLimit
        HasDisadLimit = UserSettings.HasDisadLimit
        HasQuirkLimit = UserSettings.HasQuirkLimit
        RuleOf = UserSettings.RuleOf
        GlobalRuleOf = UserSettings.GlobalRuleOf
        UseDiceAddsConversion = UserSettings.UseDiceAddsConversion
        ModMultPercents = UserSettings.ModMultPercents
        AllowNonIQOptSpecs = UserSettings.AllowNonIQOptSpecs
        ModMaxNegPercentLimit = UserSettings.ModMaxNegPercentLimit
        NoDefaultLevelDiscount = UserSettings.NoDefaultLevelDiscount
        FlagOverspentSkills = UserSettings.FlagOverspentSkills
        ApplyDBToActiveDefenses = UserSettings.ApplyDBToActiveDefenses

        AllowStackingFortify = UserSettings.AllowStackingFortify
        AllowStackingDeflect = UserSettings.AllowStackingDeflect

        NeedsDefaultLevelStats = UserSettings.NeedsDefaultLevelStats
        NeedsDefaultLevelAds = UserSettings.NeedsDefaultLevelAds
        NeedsDefaultLevelSkills = UserSettings.NeedsDefaultLevelSkills
        NeedsDefaultLevelSpells = UserSettings.NeedsDefaultLevelSpells
        NeedsDefaultLevelEquipment = UserSettings.NeedsDefaultLevelEquipment
        NeedsDefaultLevelManeuvers = UserSettings.NeedsDefaultLevelManeuvers
        NeedsDefaultValueStats = UserSettings.NeedsDefaultValueStats
        NeedsDefaultValueAds = UserSettings.NeedsDefaultValueAds
        NeedsDefaultValueSkills = UserSettings.NeedsDefaultValueSkills
        NeedsDefaultValueSpells = UserSettings.NeedsDefaultValueSpells
        NeedsDefaultValueEquipment = UserSettings.NeedsDefaultValueEquipment
        NeedsDefaultValueManeuvers = UserSettings.NeedsDefaultValueManeuvers
        AllowHalfPointSpells = UserSettings.AllowHalfPointSpells
        ' These resets match the initializers, so a library built from user settings has all 22
        ' _SetByFile strings empty.
        CampaignName_SetByFile = ""
        DefaultTL_SetByFile = ""
        BasePoints_SetByFile = ""
        DisadLimit_SetByFile = ""
        QuirkLimit_SetByFile = ""
        HasDisadLimit_SetByFile = ""
        HasQuirkLimit_SetByFile = ""
        RuleOf_SetByFile = ""
        GlobalRuleOf_SetByFile = ""
        UseDiceAddsConversion_SetByFile = ""
        ModMultPercents_SetByFile = ""
        AllowNonIQOptSpecs_SetByFile = ""
        ModMaxNegPercentLimit_SetByFile = ""
        NoDefaultLevelDiscount_SetByFile = ""
        FlagOverspentSkills_SetByFile = ""
        ApplyDBToActiveDefenses_SetByFile = ""
        AllowStackingFortify_SetByFile = ""
        AllowStackingDeflect_SetByFile = ""
        AllowHalfPointSpells_SetByFile = ""
        ' The three Show flags are copied after the resets; the position makes no difference
        ' because each assignment sets a different property.
        ShowBreak = UserSettings.ShowBreak
        ShowMalf = UserSettings.ShowMalf
        ShowLC = UserSettings.ShowLC
        ShowBreak_SetByFile = ""
        ShowMalf_SetByFile = ""
        ShowLC_SetByFile = ""

    End Sub
    ''' <summary>
    ''' Copy constructor that assigns each property by name, unlike CopyTo, which uses reflection; a
    ''' property added to the class must be added here by hand, or the copy keeps that property's
    ''' initializer value.
    ''' </summary>
    Public Sub New(UserSettings As LibrarySettings)
        CampaignName = UserSettings.CampaignName
        DefaultTL = UserSettings.DefaultTL
        BasePoints = UserSettings.BasePoints
        DisadLimit = UserSettings.DisadLimit
        QuirkLimit = UserSettings.QuirkLimit
        HasDisadLimit = UserSettings.HasDisadLimit
        HasQuirkLimit = UserSettings.HasQuirkLimit
        RuleOf = UserSettings.RuleOf
        GlobalRuleOf = UserSettings.GlobalRuleOf
        UseDiceAddsConversion = UserSettings.UseDiceAddsConversion
        ModMultPercents = UserSettings.ModMultPercents
        AllowNonIQOptSpecs = UserSettings.AllowNonIQOptSpecs
        ModMaxNegPercentLimit = UserSettings.ModMaxNegPercentLimit
        NoDefaultLevelDiscount = UserSettings.NoDefaultLevelDiscount
        FlagOverspentSkills = UserSettings.FlagOverspentSkills
        ApplyDBToActiveDefenses = UserSettings.ApplyDBToActiveDefenses
        AllowStackingFortify = UserSettings.AllowStackingFortify
        AllowStackingDeflect = UserSettings.AllowStackingDeflect
        NeedsDefaultLevelStats = UserSettings.NeedsDefaultLevelStats
        NeedsDefaultLevelAds = UserSettings.NeedsDefaultLevelAds
        NeedsDefaultLevelSkills = UserSettings.NeedsDefaultLevelSkills
        NeedsDefaultLevelSpells = UserSettings.NeedsDefaultLevelSpells
        NeedsDefaultLevelEquipment = UserSettings.NeedsDefaultLevelEquipment
        NeedsDefaultLevelManeuvers = UserSettings.NeedsDefaultLevelManeuvers
        NeedsDefaultValueStats = UserSettings.NeedsDefaultValueStats
        NeedsDefaultValueAds = UserSettings.NeedsDefaultValueAds
        NeedsDefaultValueSkills = UserSettings.NeedsDefaultValueSkills
        NeedsDefaultValueSpells = UserSettings.NeedsDefaultValueSpells
        NeedsDefaultValueEquipment = UserSettings.NeedsDefaultValueEquipment
        NeedsDefaultValueManeuvers = UserSettings.NeedsDefaultValueManeuvers
        AllowHalfPointSpells = UserSettings.AllowHalfPointSpells

        ' The _SetByFile strings are copied as well, so the new instance records the same strings
        ' as the source; strings are immutable, so sharing the references cannot let one instance
        ' change the other's value.
        CampaignName_SetByFile = UserSettings.CampaignName_SetByFile
        DefaultTL_SetByFile = UserSettings.DefaultTL_SetByFile
        BasePoints_SetByFile = UserSettings.BasePoints_SetByFile
        DisadLimit_SetByFile = UserSettings.DisadLimit_SetByFile
        QuirkLimit_SetByFile = UserSettings.QuirkLimit_SetByFile
        HasDisadLimit_SetByFile = UserSettings.HasDisadLimit_SetByFile
        HasQuirkLimit_SetByFile = UserSettings.HasQuirkLimit_SetByFile
        RuleOf_SetByFile = UserSettings.RuleOf_SetByFile
        GlobalRuleOf_SetByFile = UserSettings.GlobalRuleOf_SetByFile
        UseDiceAddsConversion_SetByFile = UserSettings.UseDiceAddsConversion_SetByFile
        ModMultPercents_SetByFile = UserSettings.ModMultPercents_SetByFile
        AllowNonIQOptSpecs_SetByFile = UserSettings.AllowNonIQOptSpecs_SetByFile
        ModMaxNegPercentLimit_SetByFile = UserSettings.ModMaxNegPercentLimit_SetByFile
        NoDefaultLevelDiscount_SetByFile = UserSettings.NoDefaultLevelDiscount_SetByFile
        AllowStackingFortify_SetByFile = UserSettings.AllowStackingFortify_SetByFile
        AllowStackingDeflect_SetByFile = UserSettings.AllowStackingDeflect_SetByFile
        AllowHalfPointSpells_SetByFile = UserSettings.AllowHalfPointSpells_SetByFile
        FlagOverspentSkills_SetByFile = UserSettings.FlagOverspentSkills_SetByFile
        ApplyDBToActiveDefenses_SetByFile = UserSettings.ApplyDBToActiveDefenses_SetByFile
        ShowBreak = UserSettings.ShowBreak
        ShowMalf = UserSettings.ShowMalf
        ShowLC = UserSettings.ShowLC
        ShowBreak_SetByFile = UserSettings.ShowBreak_SetByFile
        ShowMalf_SetByFile = UserSettings.ShowMalf_SetByFile
        ShowLC_SetByFile = UserSettings.ShowLC_SetByFile
    End Sub
    ''' <summary>
    ''' Copies this instance's property values onto an existing Target through reflection, so it
    ''' also covers properties added later without editing; Target must not be Nothing, since
    ''' setting an instance property through reflection needs an object.
    ''' </summary>
    Public Sub CopyTo(Target As LibrarySettings)
        ' GetProperties with no binding flags returns the public properties, which here are all
        ' read/write auto-properties; FastFileVersion is a private constant field, not a property,
        ' and is not copied.
        For Each P As System.Reflection.PropertyInfo In GetType(LibrarySettings).GetProperties()
            ' Each value is read from Me and assigned to Target unchanged; for example, BasePoints
            ' 250 on Me makes Target.BasePoints 250, and any _SetByFile strings Target already
            ' held are replaced.
            P.SetValue(Target, P.GetValue(Me, Nothing), Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Writes 57 lines: the version, 34 setting values and then 22 _SetByFile strings;
    ''' ReadFromFastFile takes them back by position, so inserting, removing or reordering a line
    ''' here needs the same change there.
    ''' </summary>
    Public Sub WriteToFastFile(fo As FileWriter)
        fo.WriteLine(FastFileVersion.ToString)
        fo.WriteLine(CampaignName)
        fo.WriteLine(DefaultTL)
        ' Integers are written with ToString, so a DisadLimit of -75 becomes the line -75, which
        ' CInt turns back into -75 when reading.
        fo.WriteLine(BasePoints.ToString)
        fo.WriteLine(DisadLimit.ToString)
        fo.WriteLine(QuirkLimit.ToString)
        ' Booleans are written as the text True or False, which CBool parses back when reading.
        fo.WriteLine(HasDisadLimit.ToString)
        fo.WriteLine(HasQuirkLimit.ToString)
        fo.WriteLine(RuleOf.ToString)
        fo.WriteLine(GlobalRuleOf.ToString)
        fo.WriteLine(UseDiceAddsConversion.ToString)
        fo.WriteLine(ModMultPercents.ToString)
        fo.WriteLine(AllowNonIQOptSpecs.ToString)
        fo.WriteLine(ModMaxNegPercentLimit.ToString)
        fo.WriteLine(NoDefaultLevelDiscount.ToString)
        fo.WriteLine(FlagOverspentSkills.ToString)
        fo.WriteLine(ApplyDBToActiveDefenses.ToString)

        fo.WriteLine(AllowStackingFortify.ToString)
        fo.WriteLine(AllowStackingDeflect.ToString)

        fo.WriteLine(NeedsDefaultLevelStats.ToString)
        fo.WriteLine(NeedsDefaultLevelAds.ToString)
        fo.WriteLine(NeedsDefaultLevelSkills.ToString)
        fo.WriteLine(NeedsDefaultLevelSpells.ToString)
        fo.WriteLine(NeedsDefaultLevelEquipment.ToString)
        fo.WriteLine(NeedsDefaultLevelManeuvers.ToString)
        fo.WriteLine(NeedsDefaultValueStats)
        fo.WriteLine(NeedsDefaultValueAds)
        fo.WriteLine(NeedsDefaultValueSkills)
        fo.WriteLine(NeedsDefaultValueSpells)
        fo.WriteLine(NeedsDefaultValueEquipment)
        fo.WriteLine(NeedsDefaultValueManeuvers)
        ' CStr on a Boolean gives the same True or False text as ToString, so this line reads back
        ' with CBool like the other flags.
        fo.WriteLine(CStr(AllowHalfPointSpells))

        fo.WriteLine(ShowBreak.ToString)
        fo.WriteLine(ShowMalf.ToString)
        fo.WriteLine(ShowLC.ToString)

        ' An empty _SetByFile string still takes a line of its own, which keeps all 22 lines in
        ' place for the reader.
        fo.WriteLine(CampaignName_SetByFile)
        fo.WriteLine(DefaultTL_SetByFile)
        fo.WriteLine(BasePoints_SetByFile)
        fo.WriteLine(DisadLimit_SetByFile)
        fo.WriteLine(QuirkLimit_SetByFile)
        fo.WriteLine(HasDisadLimit_SetByFile)
        fo.WriteLine(HasQuirkLimit_SetByFile)
        fo.WriteLine(RuleOf_SetByFile)
        fo.WriteLine(GlobalRuleOf_SetByFile)
        fo.WriteLine(UseDiceAddsConversion_SetByFile)
        fo.WriteLine(ModMultPercents_SetByFile)
        fo.WriteLine(AllowNonIQOptSpecs_SetByFile)
        fo.WriteLine(ModMaxNegPercentLimit_SetByFile)
        fo.WriteLine(NoDefaultLevelDiscount_SetByFile)
        fo.WriteLine(FlagOverspentSkills_SetByFile)
        fo.WriteLine(ApplyDBToActiveDefenses_SetByFile)
        fo.WriteLine(AllowStackingFortify_SetByFile)
        fo.WriteLine(AllowStackingDeflect_SetByFile)
        fo.WriteLine(AllowHalfPointSpells_SetByFile)
        fo.WriteLine(ShowBreak_SetByFile)
        fo.WriteLine(ShowMalf_SetByFile)
        fo.WriteLine(ShowLC_SetByFile)
    End Sub

    ''' <summary>
    ''' Overwrites this instance's properties from the next 57 lines of fo, in the order
    ''' WriteToFastFile produced them; fo must be positioned at the version line when this is
    ''' called.
    ''' </summary>
    Public Sub ReadFromFastFile(fo As FileReader)
        Dim Version As Integer
        Dim S As String

        S = fo.FileNextLine
        ' The version line is parsed as a number, and every later line is read the same way
        ' whatever number it holds.
        Version = CInt(S)
        S = fo.FileNextLine
        CampaignName = S
        S = fo.FileNextLine
        DefaultTL = S
        S = fo.FileNextLine
        ' CInt and CBool throw an InvalidCastException on text they cannot convert; properties
        ' assigned before the failing line keep their new values, so a failed read leaves the
        ' instance partly updated.
        BasePoints = CInt(S)
        S = fo.FileNextLine
        DisadLimit = CInt(S)
        S = fo.FileNextLine
        QuirkLimit = CInt(S)
        S = fo.FileNextLine
        HasDisadLimit = CBool(S)
        S = fo.FileNextLine
        HasQuirkLimit = CBool(S)
        S = fo.FileNextLine
        RuleOf = CInt(S)
        S = fo.FileNextLine
        GlobalRuleOf = CBool(S)
        S = fo.FileNextLine
        UseDiceAddsConversion = CBool(S)
        S = fo.FileNextLine
        ModMultPercents = CBool(S)
        S = fo.FileNextLine
        AllowNonIQOptSpecs = CBool(S)
        S = fo.FileNextLine
        ModMaxNegPercentLimit = CInt(S)
        S = fo.FileNextLine
        NoDefaultLevelDiscount = CBool(S)
        S = fo.FileNextLine
        FlagOverspentSkills = CBool(S)
        S = fo.FileNextLine
        ApplyDBToActiveDefenses = CBool(S)
        S = fo.FileNextLine
        AllowStackingFortify = CBool(S)
        S = fo.FileNextLine
        AllowStackingDeflect = CBool(S)
        S = fo.FileNextLine
        NeedsDefaultLevelStats = CInt(S)
        S = fo.FileNextLine
        NeedsDefaultLevelAds = CInt(S)
        S = fo.FileNextLine
        NeedsDefaultLevelSkills = CInt(S)
        S = fo.FileNextLine
        NeedsDefaultLevelSpells = CInt(S)
        S = fo.FileNextLine
        NeedsDefaultLevelEquipment = CInt(S)
        S = fo.FileNextLine
        NeedsDefaultLevelManeuvers = CInt(S)
        S = fo.FileNextLine
        ' Text settings such as this one are stored exactly as read, with no trimming and no check
        ' against the defaults.
        NeedsDefaultValueStats = S
        S = fo.FileNextLine
        NeedsDefaultValueAds = S
        S = fo.FileNextLine
        NeedsDefaultValueSkills = S
        S = fo.FileNextLine
        NeedsDefaultValueSpells = S
        S = fo.FileNextLine
        NeedsDefaultValueEquipment = S
        S = fo.FileNextLine
        NeedsDefaultValueManeuvers = S
        S = fo.FileNextLine
        AllowHalfPointSpells = CBool(S)

        S = fo.FileNextLine
        ShowBreak = CBool(S)
        S = fo.FileNextLine
        ShowMalf = CBool(S)
        S = fo.FileNextLine
        ShowLC = CBool(S)

        ' After the 34 setting values, the remaining 22 lines are stored verbatim as _SetByFile
        ' strings, in the order they were written.
        S = fo.FileNextLine
        CampaignName_SetByFile = S
        S = fo.FileNextLine
        DefaultTL_SetByFile = S
        S = fo.FileNextLine
        BasePoints_SetByFile = S
        S = fo.FileNextLine
        DisadLimit_SetByFile = S
        S = fo.FileNextLine
        QuirkLimit_SetByFile = S
        S = fo.FileNextLine
        HasDisadLimit_SetByFile = S
        S = fo.FileNextLine
        HasQuirkLimit_SetByFile = S
        S = fo.FileNextLine
        RuleOf_SetByFile = S
        S = fo.FileNextLine
        GlobalRuleOf_SetByFile = S
        S = fo.FileNextLine
        UseDiceAddsConversion_SetByFile = S
        S = fo.FileNextLine
        ModMultPercents_SetByFile = S
        S = fo.FileNextLine
        AllowNonIQOptSpecs_SetByFile = S
        S = fo.FileNextLine
        ModMaxNegPercentLimit_SetByFile = S
        S = fo.FileNextLine
        NoDefaultLevelDiscount_SetByFile = S
        S = fo.FileNextLine
        FlagOverspentSkills_SetByFile = S
        S = fo.FileNextLine
        ApplyDBToActiveDefenses_SetByFile = S
        S = fo.FileNextLine
        AllowStackingFortify_SetByFile = S
        S = fo.FileNextLine
        AllowStackingDeflect_SetByFile = S
        S = fo.FileNextLine
        AllowHalfPointSpells_SetByFile = S
        S = fo.FileNextLine
        ShowBreak_SetByFile = S
        S = fo.FileNextLine
        ShowMalf_SetByFile = S
        S = fo.FileNextLine
        ' ShowLC_SetByFile is the last line consumed, which leaves fo just past this block for
        ' whatever the caller reads next.
        ShowLC_SetByFile = S

    End Sub
End Class
