''' <summary>
''' This is a collection of options used when expanding a character's DR
''' </summary>
''' <remarks></remarks>
Public Class ProtectionBodyImageSettings
    ''' <summary>
    ''' Character has no initializer, and LoadOut and ColorSettings start as Nothing, so a new
    ''' instance carries no character, loadout or colour settings until the caller assigns them.
    ''' </summary>
    Public Property Character As GCACharacter
    ''' <summary>
    ''' Every other option has a fixed default. Each new instance also builds its own Font
    ''' object, so two settings objects never share one unless it is assigned.
    ''' System.Drawing.Font wraps a GDI+ resource and implements IDisposable.
    ''' </summary>
    Public Property LoadOut As LoadOut = Nothing
    Public Property ColorSettings As BoxSettingsTraits = Nothing

    ''' <summary>
    ''' Should a character sheet always list DB for a given hit location as +DB, or only when
    ''' its +1 or higher?  Default is false.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AlwaysShowDB As Boolean = False

    ''' <summary>
    ''' Should the character sheet include a warning message about stacking?  Default is true
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeStackingMessage As Boolean = True

    ''' <summary>
    ''' Should we allow ImageOperations to return Red for layers issues (true) or simply avoid
    ''' returning Red for layers issues (false)?  Default is true
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowRedForLayersIssues As Boolean = True

    ''' <summary>
    ''' Should we allow ImageOperations to return Red for stacking issues (true) or simply avoid
    ''' returning Red for stacking issues (false)?  Default is true
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowRedForStackingIssues As Boolean = True

    ''' <summary>
    ''' Should we allow the DamageResistanceTraits to return "(Heavy Plate, Spines, etc.)"
    ''' instead of just "()"?  Default is false.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NoSpecialEllipses As Boolean = False

    ''' <summary>
    ''' Should the system create a DR array that is based on a calculated, minimum width
    ''' or a developer-picked width
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowGrowToFit As Boolean = True

    ''' <summary>
    ''' What font should be used when generating an image of a character's DR?  Default
    ''' is 8.25pt MicrosoftSansSerif
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TextFont As System.Drawing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F)

    ''' <summary>
    ''' Should DR {0} for various locations appear or just remain black?  Default is false.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DoNotShowDRZero As Boolean = False

    ''' <summary>
    ''' What width should the returned bitmap be?
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DesiredWidthInPixels As Integer = 0

    ''' <summary>
    ''' Should G_ShieldDRDescription have an added section about shield arcs?  Default is true
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeShieldArcs As Boolean = True
End Class
