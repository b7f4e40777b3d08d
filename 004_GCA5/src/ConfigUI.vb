' Holds the program's user-interface preferences: named flags, numbers and strings, thirteen
' ViewInfoTemplate objects, and twelve indexed slots of filter, sort and visibility state. The
' constructor fills every array slot, so the indexed properties can be read at once. CopyTo
' duplicates the whole state into another instance, replacing each template with a fresh copy and
' rebuilding the target's filter list. SaveSettings and ReadSettings move a subset of the scalar
' values to and from a SettingsManager section, each value under its own key name. The templates,
' the indexed arrays, FiltersUsed and UseEasyDragging travel only through CopyTo and never through
' the settings manager.
Imports GCA5.Interfaces
Imports C1.Win.C1Report
Imports GCA5Engine

''' <summary>
''' Two index ranges coexist here. The template array uses slots 0 to 12. The indexed flag, filter
''' and sort arrays are declared with 13 slots, but every loop in this class touches only 1 to 12,
''' which leaves slot 0 at its default.
''' </summary>
Public Class ConfigUI
    ''' <summary>
    ''' An upper bound of 12 gives 13 elements. The constructor puts a new ViewInfoTemplate in each
    ''' one, so a read through Item returns Nothing only if a caller has stored Nothing.
    ''' </summary>
    Private pViewInfoTemplates(12) As ViewInfoTemplate

    ''' <summary>
    ''' Default property, so an instance can be indexed directly as config(3). An index outside 0 to
    ''' 12 raises IndexOutOfRangeException from the array. The setter stores the reference it is
    ''' given, so the caller and this object then share one template; CopyTo avoids that by building
    ''' a new template first.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As ViewInfoTemplate
        Get
            Return pViewInfoTemplates(Index)
        End Get
        Set(value As ViewInfoTemplate)
            pViewInfoTemplates(Index) = value
        End Set
    End Property

    Public Property EditItemsShowAllFields As Boolean = False
    Public Property PreferredRTFMinimumFontSize As Single = 9.0F
    Public Property OverrideCategoryDisplayWhenHighlighted As String = ""
    ''' <summary>
    ''' Held and persisted exactly as received; nothing in this class encrypts or decrypts it.
    ''' SaveSettings and ReadSettings use the key UpdateSiteLoginName, without the Encrypted suffix,
    ''' so a change to either key name must be made in both methods.
    ''' </summary>
    Public Property UpdateSiteLoginNameEncrypted As String = ""
    Public Property UpdateSiteLoginPasswordEncrypted As String = ""
    ''' <summary>
    ''' When True, SaveSettings writes empty strings in place of the held login name and password.
    ''' The in-memory values stay as they were.
    ''' </summary>
    Public Property UpdateSiteDoNotSavePassword As Boolean = False
    Public Property LoginShowPassword As Boolean = False
    ''' <summary>
    ''' Same treatment as the update-site pair, stored under the PrivateCheckinSiteLoginName key and
    ''' blanked on save by PrivateCheckinSiteDoNotSavePassword.
    ''' </summary>
    Public Property PrivateCheckinSiteLoginNameEncrypted As String = ""
    Public Property PrivateCheckinSiteLoginPasswordEncrypted As String = ""
    Public Property PrivateCheckinSiteDoNotSavePassword As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it reads 0 until the constructor body sets it to 12. ReadSettings
    ''' caps a stored value at 99 but applies no lower bound.
    ''' </summary>
    Public Property MaxMRUSize As Integer
    Public Property HideLibraryExplainer As Boolean = False
    Public Property HideAddExplainer As Boolean = False
    Public Property HideAdvancedEditExplainer As Boolean = False
    Public Property HideLoadOutsExplainer As Boolean = False
    Public Property HideCombosExplainer As Boolean = False
    Public Property HideLayersExplainer As Boolean = False
    Public Property HideProtectDollExplainer As Boolean = False
    Public Property HideSelectExplainer As Boolean = False
    Public Property HideRandomCharacterExplainer As Boolean = False
    Public Property HidePartyLogExplainer As Boolean = False
    Public Property HideBuildCampaignBookExplainer As Boolean = False
    Public Property HideExportExplainer As Boolean = False
    Public Property HidePartyConsoleDesignerExplainer As Boolean = False
    Public Property HideTransformsExplainer As Boolean = False
    Public Property HideConsoleExplainer As Boolean = False
    Public Property HideResyncExplainer As Boolean = False
    Public Property HideHitLocationsExplainer As Boolean = False
    Public Property HideEditModesExplainer As Boolean = False
    Public Property HideSystemColorsExplainer As Boolean = False
    Public Property HideProtectOptionsExplainer As Boolean = False
    ''' <summary>
    ''' Persisted as its integer value and cast back on read, so renumbering the LoggingPanePosition
    ''' members would change what existing saved settings mean.
    ''' </summary>
    Public Property LoggingPaneMode As LoggingPanePosition = LoggingPanePosition.FormBottom
    ''' <summary>
    ''' Stored as an integer in the same way as LoggingPaneMode, so renumbering the StartupModes
    ''' values changes how old settings load.
    ''' </summary>
    Public Property StartupMode As StartupModes = StartupModes.Empty
    Public Property CampaignOnNewChar As Boolean = True
    Public Property UseEasyDragging As Boolean = False
    Public Property CharacterEditToolsButtonOrder As Integer = 0
    ''' <summary>
    ''' Held as a Boolean but persisted as an integer, unlike the other flags; see SaveSettings and
    ''' ReadSettings for the conversion.
    ''' </summary>
    Public Property CharacterEditToolsShowModsText As Boolean = False
    Public Property SysNeedsFilter As Boolean = False
    Public Property AllowGMSTagging As Boolean = False
    ''' <summary>
    ''' One of twelve per-slot flags addressed by Index 1 to 12. Assigning ShowAllHidden overwrites
    ''' all of them at once, so set individual slots after that assignment, not before it.
    ''' </summary>
    Public Property ShowHidden(ByVal Index As Integer) As Boolean
        Get
            Return pShowHidden(Index)
        End Get
        Set(value As Boolean)
            pShowHidden(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Paired with ShowAllComponents in the same way that ShowHidden is paired with ShowAllHidden.
    ''' </summary>
    Public Property ShowComponents(ByVal Index As Integer) As Boolean
        Get
            Return pShowComponents(Index)
        End Get
        Set(value As Boolean)
            pShowComponents(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor sets slots 1 to 12 to empty strings. Slot 0 is never assigned and returns
    ''' Nothing.
    ''' </summary>
    Public Property CurDisplayCat(ByVal Index As Integer) As String
        Get
            Return pCurDisplayCat(Index)
        End Get
        Set(value As String)
            pCurDisplayCat(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' UseCustomFilter and CustomFilter share an index, so slot i of one goes with slot i of the
    ''' other.
    ''' </summary>
    Public Property UseCustomFilter(ByVal Index As Integer) As Boolean
        Get
            Return pUseCustomFilter(Index)
        End Get
        Set(value As Boolean)
            pUseCustomFilter(Index) = value
        End Set
    End Property
    Public Property CustomFilter(ByVal Index As Integer) As String
        Get
            Return pCustomFilter(Index)
        End Get
        Set(value As String)
            pCustomFilter(Index) = value
        End Set
    End Property
    Public Property LogPaneClosed As Boolean = False
    Public Property InfoPaneClosed As Boolean = False
    Public Property ShowFileToolbar As Boolean = True
    Public Property ShowCharacterToolbar As Boolean = True
    Public Property ShowDisplayToolbar As Boolean = True
    Public Property PreviewSheetName As String = ""
    Public Property PreviewZoomFactor As Single = 0.0F
    Public Property CampaignLogOrderAscending As Boolean = True
    Public Property ShowAllSystemModifiers As Boolean = False
    Public Property AllowMultiLineTraitDisplay As Boolean = False
    Public Property ShowSystemTraitSymbols As Boolean = True
    Public Property HiddenItemTransparencyLevel As Integer = 150
    Public Property AllowAutoTabletMode As Boolean = True
    Public Property ForceTabletMode As Boolean = False
    Public Property LockToolbars As Boolean = False
    Public Property AllowMultiRowTraitTabs As Boolean = False
    ''' <summary>
    ''' An integer column count, taken without range checks on read or on copy, as is
    ''' TransformDialogFrozenColumns.
    ''' </summary>
    Public Property LoadoutDialogFrozenColumns As Integer = 0
    Public Property ShowEnhancedMoveInMoveBox As Boolean = True
    Public Property TransformDialogFrozenColumns As Integer = 0
    Public Property ScaleProtectImageToFit As Boolean = False
    ''' <summary>
    ''' The getter returns the last value assigned here, not a summary of the pShowHidden array. For
    ''' example, after ShowAllHidden = True followed by ShowHidden(4) = False, ShowAllHidden still
    ''' reads True.
    ''' </summary>
    Public Property ShowAllHidden As Boolean
        Get
            Return pShowAllHidden
        End Get
        Set(value As Boolean)
            pShowAllHidden = value
            Dim i As Integer
            ' Walks slots 1 to 12 only, so the bulk assignment leaves pShowHidden(0) untouched.
            For i = 1 To 12
                pShowHidden(i) = pShowAllHidden
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as ShowAllHidden: it stores the flag and copies it into slots 1 to 12 of
    ''' pShowComponents. The getter does not re-check those slots afterwards.
    ''' </summary>
    Public Property ShowAllComponents As Boolean
        Get
            Return pShowAllComponents
        End Get
        Set(value As Boolean)
            pShowAllComponents = value
            Dim i As Integer
            For i = 1 To 12
                pShowComponents(i) = pShowAllComponents
            Next
        End Set
    End Property
    Public Property FormatWeights As Boolean = False
    ''' <summary>
    ''' As a .NET custom numeric format, this pattern turns 1234.5 into 1,234.50 and 0.5 into 0.50.
    ''' The zero placeholders force at least one integer digit and exactly two decimals.
    ''' </summary>
    Public Property WeightFormat As String = "##,##0.00"
    Public Property FormatDollarCosts As Boolean = False
    ''' <summary>
    ''' Uses the same default pattern as WeightFormat but is held separately, so the two formats can
    ''' differ.
    ''' </summary>
    Public Property DollarCostFormat As String = "##,##0.00"
    Public Property ApplyFormatsToLibraryLists As Boolean = False
    Public Property ShowLibraryEQLC As Boolean = False
    Public Property ShowLibraryListFilterPane As Boolean = True
    Public Property ShowClassicTraitsFilterPane As Boolean = False
    ''' <summary>
    ''' Each instance owns its own collection. CopyTo refills the target's collection rather than
    ''' handing over this one, and neither SaveSettings nor ReadSettings touches it.
    ''' </summary>
    Public Property FiltersUsed As SortedStringCollection = New SortedStringCollection
    Public Property UnHandMyMouse As Boolean = False
    ''' <summary>
    ''' Backing flag for ShowAllHidden. Assign through the property, because writing this field
    ''' directly skips the per-slot update.
    ''' </summary>
    Dim pShowAllHidden As Boolean
    Dim pShowAllComponents As Boolean
    ''' <summary>
    ''' Declared with upper bound 12 and replaced by ReDim in the constructor; the per-slot values
    ''' live at indices 1 to 12.
    ''' </summary>
    Dim pShowHidden(12) As Boolean
    Dim pShowComponents(12) As Boolean
    Dim pCurDisplayCat(12) As String
    Dim pUseCustomFilter(12) As Boolean
    Dim pCustomFilter(12) As String
    ''' <summary>
    ''' Sort text and sort column for each slot. Unlike the other per-slot arrays, these are not
    ''' ReDim'd in the constructor, but the constructor loop still sets their slots 1 to 12 to empty
    ''' strings and 0.
    ''' </summary>
    Dim pOrderBy(12) As String
    Dim pOrderByColumn(12) As Integer

    ''' <summary>
    ''' A plain pass-through to pOrderBy. Like the other indexed properties it has no range check of
    ''' its own, so the array's bounds decide which indices work.
    ''' </summary>
    Public Property OrderBy(ByVal Index As Integer) As String
        Get
            Return pOrderBy(Index)
        End Get
        Set(value As String)
            pOrderBy(Index) = value
        End Set
    End Property

    Public Property OrderByColumn(ByVal Index As Integer) As Integer
        Get
            Return pOrderByColumn(Index)
        End Get
        Set(value As Integer)
            pOrderByColumn(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Builds all thirteen templates and gives every per-slot entry from 1 to 12 a defined starting
    ''' value, so callers can read those slots without a null check.
    ''' </summary>
    Public Sub New()
        Dim i As Integer
        For i = 0 To 12
            pViewInfoTemplates(i) = New ViewInfoTemplate
        Next
        ' ReDim without Preserve replaces each array with a new 13-element array holding default
        ' values. The loop below then sets the values that are actually used.
        ReDim pShowHidden(12)
        ReDim pShowComponents(12)
        ReDim pCurDisplayCat(12)
        ReDim pUseCustomFilter(12)
        ReDim pCustomFilter(12)
        pShowAllHidden = False
        pShowAllComponents = False
        ' The property has no initializer, so this is where a new instance gets its starting size
        ' of 12.
        MaxMRUSize = 12
        For i = 1 To 12
            pShowHidden(i) = False
            pShowComponents(i) = False
            pUseCustomFilter(i) = False
            pCustomFilter(i) = ""
            pCurDisplayCat(i) = ""
            pOrderBy(i) = ""
            pOrderByColumn(i) = 0
        Next
    End Sub

    ''' <summary>
    ''' Copies every property of this instance into TargetCopy and overwrites what it held.
    ''' TargetCopy must be a non-null instance whose FiltersUsed collection exists, because that
    ''' collection is cleared and refilled rather than replaced.
    ''' </summary>
    Public Sub CopyTo(ByVal TargetCopy As ConfigUI)
        Dim i As Integer
        Dim vit As ViewInfoTemplate
        For i = 0 To 12
            ' Creates a fresh template for each slot and fills it with ViewInfoTemplate.CopyTo, so
            ' editing a template in the copy does not reach back into this instance.
            vit = New ViewInfoTemplate
            pViewInfoTemplates(i).CopyTo(vit)
            ' Goes through the target's default Item property, which stores the new reference in
            ' that slot.
            TargetCopy(i) = vit
        Next
        ' Scalar properties are plain assignments. Sharing strings between the two instances has
        ' no side effects, because .NET strings cannot be changed in place.
        TargetCopy.EditItemsShowAllFields = EditItemsShowAllFields
        TargetCopy.PreferredRTFMinimumFontSize = PreferredRTFMinimumFontSize
        TargetCopy.OverrideCategoryDisplayWhenHighlighted = OverrideCategoryDisplayWhenHighlighted
        TargetCopy.UpdateSiteLoginNameEncrypted = UpdateSiteLoginNameEncrypted
        TargetCopy.UpdateSiteLoginPasswordEncrypted = UpdateSiteLoginPasswordEncrypted
        TargetCopy.UpdateSiteDoNotSavePassword = UpdateSiteDoNotSavePassword
        TargetCopy.LoginShowPassword = LoginShowPassword
        TargetCopy.PrivateCheckinSiteLoginNameEncrypted = PrivateCheckinSiteLoginNameEncrypted
        TargetCopy.PrivateCheckinSiteLoginPasswordEncrypted = PrivateCheckinSiteLoginPasswordEncrypted
        TargetCopy.PrivateCheckinSiteDoNotSavePassword = PrivateCheckinSiteDoNotSavePassword
        TargetCopy.MaxMRUSize = MaxMRUSize
        TargetCopy.HideLibraryExplainer = HideLibraryExplainer
        TargetCopy.HideAddExplainer = HideAddExplainer
        TargetCopy.HideAdvancedEditExplainer = HideAdvancedEditExplainer
        TargetCopy.HideLoadOutsExplainer = HideLoadOutsExplainer
        TargetCopy.HideCombosExplainer = HideCombosExplainer
        TargetCopy.HideLayersExplainer = HideLayersExplainer
        TargetCopy.HideProtectDollExplainer = HideProtectDollExplainer
        TargetCopy.HideSelectExplainer = HideSelectExplainer
        TargetCopy.HideRandomCharacterExplainer = HideRandomCharacterExplainer
        TargetCopy.HidePartyLogExplainer = HidePartyLogExplainer
        TargetCopy.HideBuildCampaignBookExplainer = HideBuildCampaignBookExplainer
        TargetCopy.HideExportExplainer = HideExportExplainer
        TargetCopy.HidePartyConsoleDesignerExplainer = HidePartyConsoleDesignerExplainer
        TargetCopy.HideTransformsExplainer = HideTransformsExplainer
        TargetCopy.HideConsoleExplainer = HideConsoleExplainer
        TargetCopy.HideResyncExplainer = HideResyncExplainer
        TargetCopy.HideHitLocationsExplainer = HideHitLocationsExplainer
        TargetCopy.HideEditModesExplainer = HideEditModesExplainer
        TargetCopy.HideSystemColorsExplainer = HideSystemColorsExplainer
        TargetCopy.HideProtectOptionsExplainer = HideProtectOptionsExplainer
        TargetCopy.LoggingPaneMode = LoggingPaneMode
        TargetCopy.StartupMode = StartupMode
        TargetCopy.CampaignOnNewChar = CampaignOnNewChar
        TargetCopy.UseEasyDragging = UseEasyDragging
        TargetCopy.CharacterEditToolsButtonOrder = CharacterEditToolsButtonOrder
        TargetCopy.CharacterEditToolsShowModsText = CharacterEditToolsShowModsText
        TargetCopy.SysNeedsFilter = SysNeedsFilter
        TargetCopy.AllowGMSTagging = AllowGMSTagging
        TargetCopy.LogPaneClosed = LogPaneClosed
        TargetCopy.InfoPaneClosed = InfoPaneClosed
        TargetCopy.ShowFileToolbar = ShowFileToolbar
        TargetCopy.ShowCharacterToolbar = ShowCharacterToolbar
        TargetCopy.ShowDisplayToolbar = ShowDisplayToolbar
        TargetCopy.PreviewSheetName = PreviewSheetName
        TargetCopy.PreviewZoomFactor = PreviewZoomFactor
        TargetCopy.CampaignLogOrderAscending = CampaignLogOrderAscending
        TargetCopy.ShowAllSystemModifiers = ShowAllSystemModifiers
        TargetCopy.AllowMultiLineTraitDisplay = AllowMultiLineTraitDisplay
        TargetCopy.ShowSystemTraitSymbols = ShowSystemTraitSymbols
        TargetCopy.HiddenItemTransparencyLevel = HiddenItemTransparencyLevel
        TargetCopy.AllowAutoTabletMode = AllowAutoTabletMode
        TargetCopy.ForceTabletMode = ForceTabletMode
        TargetCopy.LockToolbars = LockToolbars
        TargetCopy.AllowMultiRowTraitTabs = AllowMultiRowTraitTabs
        TargetCopy.LoadoutDialogFrozenColumns = LoadoutDialogFrozenColumns
        TargetCopy.ShowEnhancedMoveInMoveBox = ShowEnhancedMoveInMoveBox
        TargetCopy.TransformDialogFrozenColumns = TransformDialogFrozenColumns
        TargetCopy.ScaleProtectImageToFit = ScaleProtectImageToFit

        ' These two assignments must come before the per-slot loop, because their setters
        ' overwrite slots 1 to 12 of the target's arrays. The loop then restores each slot's own
        ' value. Example: if the source has ShowAllHidden True and ShowHidden(2) False, the setter
        ' first makes all target slots True, and the loop then puts slot 2 back to False.
        TargetCopy.ShowAllComponents = ShowAllComponents
        TargetCopy.ShowAllHidden = ShowAllHidden
        ' Slot 0 of the indexed arrays is not copied, which matches the range the constructor
        ' initializes.
        For i = 1 To 12
            TargetCopy.ShowComponents(i) = ShowComponents(i)
            TargetCopy.ShowHidden(i) = ShowHidden(i)
            TargetCopy.CurDisplayCat(i) = CurDisplayCat(i)
            TargetCopy.UseCustomFilter(i) = UseCustomFilter(i)
            TargetCopy.CustomFilter(i) = CustomFilter(i)
            TargetCopy.OrderBy(i) = OrderBy(i)
            TargetCopy.OrderByColumn(i) = OrderByColumn(i)
        Next
        TargetCopy.FormatWeights = FormatWeights
        TargetCopy.WeightFormat = WeightFormat
        TargetCopy.FormatDollarCosts = FormatDollarCosts
        TargetCopy.DollarCostFormat = DollarCostFormat
        TargetCopy.ApplyFormatsToLibraryLists = ApplyFormatsToLibraryLists
        TargetCopy.ShowLibraryEQLC = ShowLibraryEQLC
        TargetCopy.ShowLibraryListFilterPane = ShowLibraryListFilterPane
        TargetCopy.ShowClassicTraitsFilterPane = ShowClassicTraitsFilterPane
        ' Cleared first so that entries already in the target do not survive. Each string is then
        ' added with an empty second argument.
        TargetCopy.FiltersUsed.Clear()
        Dim MyFilter As String
        For Each MyFilter In FiltersUsed
            TargetCopy.FiltersUsed.Add(MyFilter, "")
        Next
        TargetCopy.UnHandMyMouse = UnHandMyMouse
    End Sub

    ''' <summary>
    ''' Writes the persisted subset into the named section of MyUserSettings. Each call here passes
    ''' a fixed constant as the third argument, while ReadSettings passes the current value in that
    ''' position. Key strings must match those in ReadSettings exactly, because nothing else links a
    ''' stored value to its property.
    ''' </summary>
    Public Sub SaveSettings(ByVal SectionName As String, ByVal MyUserSettings As SettingsManager)
        MyUserSettings.BooleanValue(SectionName, "HideLibraryExplainer", False) = HideLibraryExplainer
        MyUserSettings.BooleanValue(SectionName, "HideAddExplainer", False) = HideAddExplainer
        MyUserSettings.BooleanValue(SectionName, "HideAdvancedEditExplainer", False) = HideAdvancedEditExplainer
        MyUserSettings.BooleanValue(SectionName, "HideLoadOutsExplainer", False) = HideLoadOutsExplainer
        MyUserSettings.BooleanValue(SectionName, "HideCombosExplainer", False) = HideCombosExplainer
        MyUserSettings.BooleanValue(SectionName, "HideLayersExplainer", False) = HideLayersExplainer
        MyUserSettings.BooleanValue(SectionName, "HideProtectDollExplainer", False) = HideProtectDollExplainer
        MyUserSettings.BooleanValue(SectionName, "HideSelectExplainer", False) = HideSelectExplainer
        MyUserSettings.BooleanValue(SectionName, "HideRandomCharacterExplainer", False) = HideRandomCharacterExplainer
        MyUserSettings.BooleanValue(SectionName, "HidePartyLogExplainer", False) = HidePartyLogExplainer
        MyUserSettings.BooleanValue(SectionName, "HideBuildCampaignBookExplainer", False) = HideBuildCampaignBookExplainer
        MyUserSettings.BooleanValue(SectionName, "HideExportExplainer", False) = HideExportExplainer
        MyUserSettings.BooleanValue(SectionName, "HidePartyConsoleDesignerExplainer", False) = HidePartyConsoleDesignerExplainer
        MyUserSettings.BooleanValue(SectionName, "HideTransformsExplainer", False) = HideTransformsExplainer
        MyUserSettings.BooleanValue(SectionName, "HideConsoleExplainer", False) = HideConsoleExplainer
        MyUserSettings.BooleanValue(SectionName, "HideResyncExplainer", False) = HideResyncExplainer
        MyUserSettings.BooleanValue(SectionName, "HideHitLocationsExplainer", False) = HideHitLocationsExplainer
        MyUserSettings.BooleanValue(SectionName, "HideEditModesExplainer", False) = HideEditModesExplainer
        MyUserSettings.BooleanValue(SectionName, "HideSystemColorsExplainer", False) = HideSystemColorsExplainer
        MyUserSettings.BooleanValue(SectionName, "HideProtectOptionsExplainer", False) = HideProtectOptionsExplainer

        ' Saved as the enum's underlying integer.
        MyUserSettings.IntegerValue(SectionName, "StartupMode", 0) = CInt(StartupMode)

        MyUserSettings.BooleanValue(SectionName, "EditItemsShowAllFields", False) = EditItemsShowAllFields
        MyUserSettings.SingleValue(SectionName, "PreferredRTFMinimumFontSize", 0) = PreferredRTFMinimumFontSize
        MyUserSettings.StringValue(SectionName, "OverrideCategoryDisplayWhenHighlighted", "") = OverrideCategoryDisplayWhenHighlighted
        MyUserSettings.BooleanValue(SectionName, "LoginShowPassword", False) = LoginShowPassword
        MyUserSettings.BooleanValue(SectionName, "UpdateSiteDoNotSavePassword", False) = UpdateSiteDoNotSavePassword
        ' When this flag is set, empty strings replace whatever an earlier save stored under these
        ' keys. Clearing a saved login therefore needs only this flag and a save.
        If UpdateSiteDoNotSavePassword Then
            MyUserSettings.StringValue(SectionName, "UpdateSiteLoginName", "") = ""
            MyUserSettings.StringValue(SectionName, "UpdateSiteLoginPassword", "") = ""
        Else
            MyUserSettings.StringValue(SectionName, "UpdateSiteLoginName", "") = UpdateSiteLoginNameEncrypted
            MyUserSettings.StringValue(SectionName, "UpdateSiteLoginPassword", "") = UpdateSiteLoginPasswordEncrypted
        End If
        MyUserSettings.BooleanValue(SectionName, "PrivateCheckinSiteDoNotSavePassword", False) = PrivateCheckinSiteDoNotSavePassword
        ' Applies the same rule to the private check-in login.
        If PrivateCheckinSiteDoNotSavePassword Then
            MyUserSettings.StringValue(SectionName, "PrivateCheckinSiteLoginName", "") = ""
            MyUserSettings.StringValue(SectionName, "PrivateCheckinSiteLoginPassword", "") = ""
        Else
            MyUserSettings.StringValue(SectionName, "PrivateCheckinSiteLoginName", "") = PrivateCheckinSiteLoginNameEncrypted
            MyUserSettings.StringValue(SectionName, "PrivateCheckinSiteLoginPassword", "") = PrivateCheckinSiteLoginPasswordEncrypted
        End If
        MyUserSettings.IntegerValue(SectionName, "MaxMRUSize", 0) = MaxMRUSize
        MyUserSettings.IntegerValue(SectionName, "LoggingPaneMode", 0) = CInt(LoggingPaneMode)
        MyUserSettings.BooleanValue(SectionName, "LogPaneClosed", False) = LogPaneClosed
        MyUserSettings.BooleanValue(SectionName, "InfoPaneClosed", False) = InfoPaneClosed
        MyUserSettings.BooleanValue(SectionName, "ShowFileToolbar", False) = ShowFileToolbar
        MyUserSettings.BooleanValue(SectionName, "ShowCharacterToolbar", False) = ShowCharacterToolbar
        MyUserSettings.BooleanValue(SectionName, "ShowDisplayToolbar", False) = ShowDisplayToolbar
        MyUserSettings.StringValue(SectionName, "PreviewSheetName", "") = PreviewSheetName
        MyUserSettings.SingleValue(SectionName, "PreviewZoomFactor", 0) = PreviewZoomFactor
        MyUserSettings.BooleanValue(SectionName, "CampaignLogOrderAscending", False) = CampaignLogOrderAscending
        MyUserSettings.IntegerValue(SectionName, "CharacterEditToolsButtonOrder", 0) = CharacterEditToolsButtonOrder
        ' CInt on a Boolean yields -1 for True and 0 for False, so this key holds -1 or 0 rather
        ' than a Boolean entry.
        MyUserSettings.IntegerValue(SectionName, "CharacterEditToolsShowModsText", 0) = CInt(CharacterEditToolsShowModsText)
        ' Only the bulk flags are saved; the twelve individual ShowHidden and ShowComponents slots
        ' are not written.
        MyUserSettings.BooleanValue(SectionName, "ShowAllHidden", False) = ShowAllHidden
        MyUserSettings.BooleanValue(SectionName, "ShowAllComponents", False) = ShowAllComponents
        MyUserSettings.BooleanValue(SectionName, "SysNeedsFilter", False) = SysNeedsFilter
        MyUserSettings.BooleanValue(SectionName, "AllowGMSTagging", False) = AllowGMSTagging
        MyUserSettings.BooleanValue(SectionName, "ShowAllSystemModifiers", False) = ShowAllSystemModifiers
        MyUserSettings.BooleanValue(SectionName, "AllowMultiLineTraitDisplay", False) = AllowMultiLineTraitDisplay
        MyUserSettings.BooleanValue(SectionName, "CampaignOnNewChar", False) = CampaignOnNewChar
        MyUserSettings.BooleanValue(SectionName, "ShowSystemTraitSymbols", False) = ShowSystemTraitSymbols
        MyUserSettings.IntegerValue(SectionName, "HiddenItemTransparencyLevel", 0) = HiddenItemTransparencyLevel
        MyUserSettings.BooleanValue(SectionName, "AllowMultiRowTraitTabs", False) = AllowMultiRowTraitTabs
        MyUserSettings.BooleanValue(SectionName, "AllowAutoTabletMode", False) = AllowAutoTabletMode
        MyUserSettings.BooleanValue(SectionName, "ForceTabletMode", False) = ForceTabletMode
        MyUserSettings.BooleanValue(SectionName, "LockToolbars", False) = LockToolbars
        MyUserSettings.IntegerValue(SectionName, "LoadoutDialogFrozenColumns", 0) = LoadoutDialogFrozenColumns
        MyUserSettings.BooleanValue(SectionName, "ShowEnhancedMoveInMoveBox", False) = ShowEnhancedMoveInMoveBox
        MyUserSettings.IntegerValue(SectionName, "TransformDialogFrozenColumns", 0) = TransformDialogFrozenColumns
        MyUserSettings.BooleanValue(SectionName, "ScaleProtectImageToFit", False) = ScaleProtectImageToFit

        MyUserSettings.BooleanValue(SectionName, "FormatWeights", False) = FormatWeights
        MyUserSettings.StringValue(SectionName, "WeightFormat", "") = WeightFormat
        MyUserSettings.BooleanValue(SectionName, "FormatDollarCosts", False) = FormatDollarCosts
        MyUserSettings.StringValue(SectionName, "DollarCostFormat", "") = DollarCostFormat
        MyUserSettings.BooleanValue(SectionName, "ApplyFormatsToLibraryLists", False) = ApplyFormatsToLibraryLists
        MyUserSettings.BooleanValue(SectionName, "ShowLibraryEQLC", False) = ShowLibraryEQLC
        MyUserSettings.BooleanValue(SectionName, "ShowLibraryListFilterPane", False) = ShowLibraryListFilterPane
        MyUserSettings.BooleanValue(SectionName, "ShowClassicTraitsFilterPane", False) = ShowClassicTraitsFilterPane
        MyUserSettings.BooleanValue(SectionName, "UnHandMyMouse", False) = UnHandMyMouse
    End Sub


    ''' <summary>
    ''' Loads each persisted value from the named section, handing the manager the current value as
    ''' the third argument, so a fresh instance supplies its declared initializers there. Order
    ''' mostly does not matter, except that reading ShowAllHidden and ShowAllComponents runs their
    ''' setters and resets slots 1 to 12.
    ''' </summary>
    Public Sub ReadSettings(ByVal SectionName As String, ByVal MyUserSettings As SettingsManager)

        HideLibraryExplainer = MyUserSettings.BooleanValue(SectionName, "HideLibraryExplainer", HideLibraryExplainer)
        HideAddExplainer = MyUserSettings.BooleanValue(SectionName, "HideAddExplainer", HideAddExplainer)
        HideAdvancedEditExplainer = MyUserSettings.BooleanValue(SectionName, "HideAdvancedEditExplainer", HideAdvancedEditExplainer)
        HideLoadOutsExplainer = MyUserSettings.BooleanValue(SectionName, "HideLoadOutsExplainer", HideLoadOutsExplainer)
        HideCombosExplainer = MyUserSettings.BooleanValue(SectionName, "HideCombosExplainer", HideCombosExplainer)
        HideLayersExplainer = MyUserSettings.BooleanValue(SectionName, "HideLayersExplainer", HideLayersExplainer)
        HideProtectDollExplainer = MyUserSettings.BooleanValue(SectionName, "HideProtectDollExplainer", HideProtectDollExplainer)
        HideSelectExplainer = MyUserSettings.BooleanValue(SectionName, "HideSelectExplainer", HideSelectExplainer)
        HideRandomCharacterExplainer = MyUserSettings.BooleanValue(SectionName, "HideRandomCharacterExplainer", HideRandomCharacterExplainer)
        HidePartyLogExplainer = MyUserSettings.BooleanValue(SectionName, "HidePartyLogExplainer", HidePartyLogExplainer)
        HideBuildCampaignBookExplainer = MyUserSettings.BooleanValue(SectionName, "HideBuildCampaignBookExplainer", HideBuildCampaignBookExplainer)
        HideExportExplainer = MyUserSettings.BooleanValue(SectionName, "HideExportExplainer", HideExportExplainer)
        HidePartyConsoleDesignerExplainer = MyUserSettings.BooleanValue(SectionName, "HidePartyConsoleDesignerExplainer", HidePartyConsoleDesignerExplainer)
        HideTransformsExplainer = MyUserSettings.BooleanValue(SectionName, "HideTransformsExplainer", HideTransformsExplainer)
        HideConsoleExplainer = MyUserSettings.BooleanValue(SectionName, "HideConsoleExplainer", HideConsoleExplainer)
        HideResyncExplainer = MyUserSettings.BooleanValue(SectionName, "HideResyncExplainer", HideResyncExplainer)
        HideHitLocationsExplainer = MyUserSettings.BooleanValue(SectionName, "HideHitLocationsExplainer", HideHitLocationsExplainer)
        HideEditModesExplainer = MyUserSettings.BooleanValue(SectionName, "HideEditModesExplainer", HideEditModesExplainer)
        HideSystemColorsExplainer = MyUserSettings.BooleanValue(SectionName, "HideSystemColorsExplainer", HideSystemColorsExplainer)
        HideProtectOptionsExplainer = MyUserSettings.BooleanValue(SectionName, "HideProtectOptionsExplainer", HideProtectOptionsExplainer)

        ' CType from Integer to an enum does no range check, so a stored number with no matching
        ' StartupModes member still loads as that number.
        StartupMode = CType(MyUserSettings.IntegerValue(SectionName, "StartupMode", CInt(StartupMode)), StartupModes)

        EditItemsShowAllFields = MyUserSettings.BooleanValue(SectionName, "EditItemsShowAllFields", EditItemsShowAllFields)
        PreferredRTFMinimumFontSize = MyUserSettings.SingleValue(SectionName, "PreferredRTFMinimumFontSize", PreferredRTFMinimumFontSize)
        OverrideCategoryDisplayWhenHighlighted = MyUserSettings.StringValue(SectionName, "OverrideCategoryDisplayWhenHighlighted", OverrideCategoryDisplayWhenHighlighted)
        LoginShowPassword = MyUserSettings.BooleanValue(SectionName, "LoginShowPassword", LoginShowPassword)
        UpdateSiteDoNotSavePassword = MyUserSettings.BooleanValue(SectionName, "UpdateSiteDoNotSavePassword", UpdateSiteDoNotSavePassword)
        ' Read whatever the DoNotSavePassword flag says. After a save with that flag set, these
        ' keys hold empty strings.
        UpdateSiteLoginNameEncrypted = MyUserSettings.StringValue(SectionName, "UpdateSiteLoginName", UpdateSiteLoginNameEncrypted)
        UpdateSiteLoginPasswordEncrypted = MyUserSettings.StringValue(SectionName, "UpdateSiteLoginPassword", UpdateSiteLoginPasswordEncrypted)
        PrivateCheckinSiteDoNotSavePassword = MyUserSettings.BooleanValue(SectionName, "PrivateCheckinSiteDoNotSavePassword", PrivateCheckinSiteDoNotSavePassword)
        PrivateCheckinSiteLoginNameEncrypted = MyUserSettings.StringValue(SectionName, "PrivateCheckinSiteLoginName", PrivateCheckinSiteLoginNameEncrypted)
        PrivateCheckinSiteLoginPasswordEncrypted = MyUserSettings.StringValue(SectionName, "PrivateCheckinSiteLoginPassword", PrivateCheckinSiteLoginPasswordEncrypted)
        MaxMRUSize = MyUserSettings.IntegerValue(SectionName, "MaxMRUSize", MaxMRUSize)
        ' Example: a stored 150 becomes 99, while a stored 20 or -1 passes through unchanged.
        If MaxMRUSize > 99 Then MaxMRUSize = 99
        ' Uses the same unchecked enum cast as StartupMode.
        LoggingPaneMode = CType(MyUserSettings.IntegerValue(SectionName, "LoggingPaneMode", CInt(LoggingPaneMode)), LoggingPanePosition)
        LogPaneClosed = MyUserSettings.BooleanValue(SectionName, "LogPaneClosed", LogPaneClosed)
        InfoPaneClosed = MyUserSettings.BooleanValue(SectionName, "InfoPaneClosed", InfoPaneClosed)
        ShowFileToolbar = MyUserSettings.BooleanValue(SectionName, "ShowFileToolbar", ShowFileToolbar)
        ShowCharacterToolbar = MyUserSettings.BooleanValue(SectionName, "ShowCharacterToolbar", ShowCharacterToolbar)
        ShowDisplayToolbar = MyUserSettings.BooleanValue(SectionName, "ShowDisplayToolbar", ShowDisplayToolbar)
        PreviewSheetName = MyUserSettings.StringValue(SectionName, "PreviewSheetName", PreviewSheetName)
        PreviewZoomFactor = MyUserSettings.SingleValue(SectionName, "PreviewZoomFactor", PreviewZoomFactor)
        CampaignLogOrderAscending = MyUserSettings.BooleanValue(SectionName, "CampaignLogOrderAscending", CampaignLogOrderAscending)
        CharacterEditToolsButtonOrder = MyUserSettings.IntegerValue(SectionName, "CharacterEditToolsButtonOrder", CharacterEditToolsButtonOrder)
        ' CBool maps 0 to False and any other integer to True. The -1 written by SaveSettings
        ' therefore comes back as True, and a stored 1 would too.
        CharacterEditToolsShowModsText = CBool(MyUserSettings.IntegerValue(SectionName, "CharacterEditToolsShowModsText", CInt(CharacterEditToolsShowModsText)))
        ' Assigning through the property runs its setter, so every ShowHidden slot from 1 to 12
        ' takes this value as soon as it loads.
        ShowAllHidden = MyUserSettings.BooleanValue(SectionName, "ShowAllHidden", ShowAllHidden)
        ' Likewise resets every ShowComponents slot from 1 to 12 to the loaded value.
        ShowAllComponents = MyUserSettings.BooleanValue(SectionName, "ShowAllComponents", ShowAllComponents)
        SysNeedsFilter = MyUserSettings.BooleanValue(SectionName, "SysNeedsFilter", SysNeedsFilter)
        AllowGMSTagging = MyUserSettings.BooleanValue(SectionName, "AllowGMSTagging", AllowGMSTagging)
        ShowAllSystemModifiers = MyUserSettings.BooleanValue(SectionName, "ShowAllSystemModifiers", ShowAllSystemModifiers)
        AllowMultiLineTraitDisplay = MyUserSettings.BooleanValue(SectionName, "AllowMultiLineTraitDisplay", AllowMultiLineTraitDisplay)
        CampaignOnNewChar = MyUserSettings.BooleanValue(SectionName, "CampaignOnNewChar", CampaignOnNewChar)
        ShowSystemTraitSymbols = MyUserSettings.BooleanValue(SectionName, "ShowSystemTraitSymbols", ShowSystemTraitSymbols)
        ' Read without a bounds check, unlike MaxMRUSize.
        HiddenItemTransparencyLevel = MyUserSettings.IntegerValue(SectionName, "HiddenItemTransparencyLevel", HiddenItemTransparencyLevel)
        AllowMultiRowTraitTabs = MyUserSettings.BooleanValue(SectionName, "AllowMultiRowTraitTabs", AllowMultiRowTraitTabs)
        AllowAutoTabletMode = MyUserSettings.BooleanValue(SectionName, "AllowAutoTabletMode", AllowAutoTabletMode)
        ForceTabletMode = MyUserSettings.BooleanValue(SectionName, "ForceTabletMode", ForceTabletMode)
        LockToolbars = MyUserSettings.BooleanValue(SectionName, "LockToolbars", LockToolbars)
        LoadoutDialogFrozenColumns = MyUserSettings.IntegerValue(SectionName, "LoadoutDialogFrozenColumns", LoadoutDialogFrozenColumns)
        ShowEnhancedMoveInMoveBox = MyUserSettings.BooleanValue(SectionName, "ShowEnhancedMoveInMoveBox", ShowEnhancedMoveInMoveBox)
        TransformDialogFrozenColumns = MyUserSettings.IntegerValue(SectionName, "TransformDialogFrozenColumns", TransformDialogFrozenColumns)
        ScaleProtectImageToFit = MyUserSettings.BooleanValue(SectionName, "ScaleProtectImageToFit", ScaleProtectImageToFit)

        FormatWeights = MyUserSettings.BooleanValue(SectionName, "FormatWeights", FormatWeights)
        WeightFormat = MyUserSettings.StringValue(SectionName, "WeightFormat", WeightFormat)
        FormatDollarCosts = MyUserSettings.BooleanValue(SectionName, "FormatDollarCosts", FormatDollarCosts)
        DollarCostFormat = MyUserSettings.StringValue(SectionName, "DollarCostFormat", DollarCostFormat)
        ApplyFormatsToLibraryLists = MyUserSettings.BooleanValue(SectionName, "ApplyFormatsToLibraryLists", ApplyFormatsToLibraryLists)
        ShowLibraryEQLC = MyUserSettings.BooleanValue(SectionName, "ShowLibraryEQLC", ShowLibraryEQLC)
        ShowLibraryListFilterPane = MyUserSettings.BooleanValue(SectionName, "ShowLibraryListFilterPane", ShowLibraryListFilterPane)
        ShowClassicTraitsFilterPane = MyUserSettings.BooleanValue(SectionName, "ShowClassicTraitsFilterPane", ShowClassicTraitsFilterPane)
        ' This is the last key read. A new setting needs matching lines in CopyTo, SaveSettings
        ' and here; otherwise it will not be copied or persisted.
        UnHandMyMouse = MyUserSettings.BooleanValue(SectionName, "UnHandMyMouse", UnHandMyMouse)
    End Sub

End Class
