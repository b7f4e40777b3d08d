Partial Public Class frmOptions

    ''' <summary>The trait lists whose duplicates EngineConfig.RefuseDupes refuses, by list number.</summary>
    Private Enum Traits
        ''' <summary>
        ''' Each member takes its value from the matching modConstants list number, so a Traits
        ''' value can be used directly wherever that list number is expected.
        ''' </summary>
        Language = modConstants.Languages
        Culture = modConstants.Cultures
        Adv = modConstants.Ads
        Perk = modConstants.Perks
        Disad = modConstants.Disads
        Quirk = modConstants.Quirks
        Feature = modConstants.Features
        Skill = modConstants.Skills
        Spell = modConstants.Spells
        Equipment = modConstants.Equipment
        Templates = modConstants.Templates
    End Enum

End Class
