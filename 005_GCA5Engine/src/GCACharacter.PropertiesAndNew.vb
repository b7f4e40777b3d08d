' Holds GCACharacter's descriptive fields, loadout and transform selection, encumbrance, base
' damage and defense values, display options and custom tab names, plus the constructors and the
' startup initialisers. Descriptive setters trim input and raise Updated() only on a real change.
' SetCurrentLoadout and SetCurrentTransform also rerun Calculate(), which the plain property
' setters do not. Every constructor resets the same field set, attaches the library and owner,
' then runs InitializeData and either InitStartupValues or a file read. Each constructor ends by
' clearing pDirty. InitStartupValues copies library skill types and the damage table into lists
' the character owns, and logs a creation entry.
Imports System.Security.Cryptography
Imports System.Xml.Schema

Partial Public Class GCACharacter
   Implements ITaggedObject

#Region "Properties"


   ''' <summary>
   ''' Free-text height. The setter caps it at 200 characters and signals Updated() only when the
   ''' stored text actually changes.
   ''' </summary>
   Public Property Height As String
      Get
         Return MyHeight
      End Get
      Set(ByVal Value As String)
         Dim GenUpdate As Boolean = False

         'do housekeeping
         If Value.Length > 200 Then
            ' Left keeps the first 200 characters, so over-long input is silently cut rather than
            ' rejected.
            Value = Left(Value, 200)
         End If

         ' The comparison uses the already trimmed value. Setting a 250-character string whose
         ' first 200 characters equal the current height therefore raises no update.
         If Value <> MyHeight Then
            GenUpdate = True
         End If

         MyHeight = Value
         ' Updated() runs after MyHeight is stored, so anything it triggers reads the new value.
         If GenUpdate Then
            Updated()
         End If
      End Set
   End Property

   'general properties
   Public Property Weight As String
      Get
         Return MyWeight
      End Get
      Set(ByVal Value As String)
         ' Same pattern as Height: trim to 200 characters, compare, store, then call Updated()
         ' only if the text differed.
         Dim GenUpdate As Boolean = False

         'do housekeeping
         If Value.Length > 200 Then
            Value = Left(Value, 200)
         End If

         If Value <> MyWeight Then
            GenUpdate = True
         End If

         MyWeight = Value
         If GenUpdate Then
            Updated()
         End If
      End Set
   End Property

   ''' <summary>
   ''' Age is free text, like Height and Weight, not a number. It has the same 200-character cap and
   ''' change-only update.
   ''' </summary>
   Public Property Age As String
      Get
         Return MyAge
      End Get
      Set(ByVal Value As String)
         Dim GenUpdate As Boolean = False

         'do housekeeping
         If Value.Length > 200 Then
            Value = Left(Value, 200)
         End If

         If Value <> MyAge Then
            GenUpdate = True
         End If

         MyAge = Value
         If GenUpdate Then
            Updated()
         End If
      End Set
   End Property

   ''' <summary>
   ''' Unlike Height, Weight and Age, appearance text has no length cap. Only the change check
   ''' before Updated() applies.
   ''' </summary>
   Public Property Appearance As String
      Get
         Return MyAppearance
      End Get
      Set(ByVal Value As String)
         Dim GenUpdate As Boolean = False

         If Value <> MyAppearance Then
            GenUpdate = True
         End If

         MyAppearance = Value
         If GenUpdate Then
            Updated()
         End If
      End Set
   End Property

   ''' <summary>
   ''' Use this, not the CurrentLoadout setter, when the choice should take effect at once. It
   ''' stores the name, recalculates the character, then signals Updated().
   ''' </summary>
   Public Sub SetCurrentLoadout(ByVal NewLoadoutName As String)
      pCurrentLoadout = NewLoadoutName
      Calculate()
      Updated()
   End Sub

   ''' <summary>
   ''' Raw access to the loadout name. Setting it here triggers neither Calculate() nor Updated(),
   ''' which suits loading or restoring state.
   ''' </summary>
   Public Property CurrentLoadout As String
      Get
         Return pCurrentLoadout
      End Get
      Set(ByVal Value As String)
         pCurrentLoadout = Value
      End Set
   End Property

   ''' <summary>
   ''' Stored, not computed here; whatever sets it elsewhere decides its meaning and units.
   ''' </summary>
   Public Property CurrentLoad As Double
      Get
         Return _CurrentLoad
      End Get
      Set(ByVal Value As Double)
         _CurrentLoad = Value
      End Set
   End Property

   ''' <summary>
   ''' Read by EncumbranceMoveAdjustment, which treats 0 to 4 as graded levels and anything else as
   ''' full loss of movement.
   ''' </summary>
   Public Property EncumbranceLevel As Integer
      Get
         Return _EncumbranceLevel
      End Get
      Set(ByVal Value As Integer)
         _EncumbranceLevel = Value
      End Set
   End Property

   ''' <summary>
   ''' Returns a multiplier as text, a suffix meant to be appended to an expression, not a number.
   ''' For example, level 2 gives "* 0.6", so a base of 5 becomes "5 * 0.6".
   ''' </summary>
   Public Function EncumbranceMoveAdjustment() As String
      ' Every branch below overwrites this starting value; it only gives Result a definite value
      ' before the Select.
      Dim Result As String = "* 1"

      Select Case EncumbranceLevel
         Case 0
            Result = "* 1"
         Case 1
            Result = "* 0.8"
         Case 2
            Result = "* 0.6"
         Case 3
            Result = "* 0.4"
         Case 4
            Result = "* 0.2"
         ' Covers levels above 4 and any negative level. Both yield "* 0", which reduces movement
         ' to zero.
         Case Else
            Result = "* 0"
      End Select
      Return Result
   End Function
#End Region

#Region "Transformation Data"

   ''' <summary>
   ''' Recalculates after storing the transform name but, unlike SetCurrentLoadout, does not call
   ''' Updated().
   ''' </summary>
   Public Sub SetCurrentTransform(ByVal NewTransformName As String)
      pCurrentTransform = NewTransformName
      Calculate()
   End Sub

   ''' <summary>
   ''' Plain storage with no recalculation; use SetCurrentTransform for a change that should take
   ''' effect.
   ''' </summary>
   Public Property CurrentTransform As String
      Get
         Return pCurrentTransform
      End Get
      Set(ByVal Value As String)
         pCurrentTransform = Value
      End Set
   End Property

   ''' <summary>
   ''' BaseSW and BaseTH keep a text form alongside separate dice and adds counts. Nothing here
   ''' keeps the text and the numbers in step.
   ''' </summary>
   Public Property BaseSW As String
      Get
         Return _BaseSW
      End Get
      Set(value As String)
         _BaseSW = value
      End Set
   End Property

   Public Property BaseSwDice As Long
      Get
         Return _BaseSwDice
      End Get
      Set(ByVal Value As Long)
         _BaseSwDice = Value
      End Set
   End Property

   Public Property BaseSwAdds As Long
      Get
         Return _BaseSwAdds
      End Get
      Set(ByVal Value As Long)
         _BaseSwAdds = Value
      End Set
   End Property

   Public Property BaseTH As String
      Get
         Return _BaseTH
      End Get
      Set(value As String)
         _BaseTH = value
      End Set
   End Property

   Public Property BaseTHDice As Long
      Get
         Return _BaseTHDice
      End Get
      Set(ByVal Value As Long)
         _BaseTHDice = Value
      End Set
   End Property

   Public Property BaseTHAdds As Long
      Get
         Return _BaseTHAdds
      End Get
      Set(ByVal Value As Long)
         _BaseTHAdds = Value
      End Set
   End Property

   ''' <summary>
   ''' Parry and Block each store an ID key, a source name and a score. These setters just hold
   ''' whatever values the caller assigns.
   ''' </summary>
   Public Property ParryIDKey As Long
      Get
         Return _ParryIDKey
      End Get
      Set(ByVal Value As Long)
         _ParryIDKey = Value
      End Set
   End Property

   Public Property ParryUsing As String
      Get
         Return _ParryUsing
      End Get
      Set(ByVal Value As String)
         _ParryUsing = Value
      End Set
   End Property

   Public Property ParryScore As Integer
      Get
         Return _ParryScore
      End Get
      Set(ByVal Value As Integer)
         _ParryScore = Value
      End Set
   End Property

   Public Property BlockIDKey As Long
      Get
         Return _BlockIDKey
      End Get
      Set(ByVal Value As Long)
         _BlockIDKey = Value
      End Set
   End Property

   Public Property BlockUsing As String
      Get
         Return _BlockUsing
      End Get
      Set(ByVal Value As String)
         _BlockUsing = Value
      End Set
   End Property

   Public Property BlockScore As Integer
      Get
         Return _BlockScore
      End Get
      Set(ByVal Value As Integer)
         _BlockScore = Value
      End Set
   End Property

   ''' <summary>
   ''' Holds a reference to the settings object as given; no copy is made here.
   ''' </summary>
   Public Property Settings As LibrarySettings
      Get
         Return _Settings
      End Get
      Set(ByVal Value As LibrarySettings)
         _Settings = Value
      End Set
   End Property


#End Region

#Region "User Selectable Display Options"

   ''' <summary>
   ''' Display preferences that are only stored here. Of them, only GrayOutInactiveItems starts True
   ''' in the constructors.
   ''' </summary>
   Public Property AllowUserTraitOrdering As Boolean
      Get
         Return _AllowUserTraitOrdering
      End Get
      Set(ByVal Value As Boolean)
         _AllowUserTraitOrdering = Value
      End Set
   End Property

   Public Property ShowCharacterTraitSymbols As Boolean
      Get
         Return _ShowCharacterTraitSymbols
      End Get
      Set(ByVal Value As Boolean)
         _ShowCharacterTraitSymbols = Value
      End Set
   End Property

   Public Property RenderNonLoadoutItemsInactive As Boolean
      Get
         Return _RenderNonLoadoutItemsInactive
      End Get
      Set(ByVal Value As Boolean)
         _RenderNonLoadoutItemsInactive = Value
      End Set
   End Property

   Public Property GrayOutInactiveItems As Boolean
      Get
         Return _GrayOutInactiveItems
      End Get
      Set(ByVal Value As Boolean)
         _GrayOutInactiveItems = Value
      End Set
   End Property

   Public Property IncludeUnassignedItemsInCurrentLoadout As Boolean
      Get
         Return _IncludeUnassignedItemsInCurrentLoadout
      End Get
      Set(ByVal Value As Boolean)
         _IncludeUnassignedItemsInCurrentLoadout = Value
      End Set
   End Property

#End Region

#Region "Basic Page Utilities - Tag Names"

   ''' <summary>
   ''' Indexed by TraitTypes. Only 0 to 12 are valid, matching the 13-slot UserTraitTabNames array
   ''' built in New. An out-of-range read returns "", and an out-of-range write is ignored.
   ''' </summary>
   Public Property CustomTabName(Index As TraitTypes) As String
      Get
         ' Compares the enum value numerically. 13 is the first index past the array's last slot,
         ' 12.
         If Index >= 13 Then Return ""
         If Index < 0 Then Return ""

         Return UserTraitTabNames(Index)
      End Get
      Set(value As String)
         ' The set side uses the same bounds, so a bad index drops the value instead of throwing
         ' IndexOutOfRangeException.
         If Index >= 13 Then Exit Property
         If Index < 0 Then Exit Property

         UserTraitTabNames(Index) = value
      End Set
   End Property

   ''' <summary>
   ''' Differs from CustomTabName in rejecting index 0 as well. Slot 0 always reads as "" through
   ''' this function, even if a name was stored there.
   ''' </summary>
   Public Function CustomTraitTabName(ByVal Index As TraitTypes) As String
      If Index >= 13 Then Return ""
      If Index <= 0 Then Return ""

      Return UserTraitTabNames(Index)
   End Function

#End Region

#Region "Creation and Initialization"

   ''' <summary>
   ''' Builds a character with no owner and an ID key of 0. It resets the same fields as the other
   ''' constructors, then runs InitializeData and InitStartupValues.
   ''' </summary>
   Public Sub New()
      MyIDKey = 0
      FileLoadingVersion = 0
      pDirty = False
      pDisplayDirty = False
      Substitutions = New Dictionary(Of String, Collection)
      ' New String(12) {} gives 13 elements (indices 0 to 12), one per trait slot checked by
      ' CustomTabName. The other (12) arrays below have the same size.
      UserTraitTabNames = New String(12) {}
      ' Seven elements, indices 0 to 6.
      pFacingDB = New Integer(6) {}
      pLastKey = 0
      pRefreshList = New Boolean(12) {}
      pCount = New Integer(12) {}
      pCost = New Double(12) {}
      pListChanged = New Boolean(12) {}
      MyPortraitFile = ""
      MyPortraitImage = Nothing
      pBackgroundRefreshList = New Boolean(12) {}
      TestSchemaSet = New XmlSchemaSet()
      LoadingSaveData = False
      FirstToucher = Nothing
      ModeTags = New Collection
      ' TraitListGroupingOptions(12) gives 13 entries, in step with the per-slot arrays above.
      TraitGrouping = New TraitListGroupingOptions(12) {}
      CachedBonuses = New Collection
      CachedConditionals = New Collection
      AllowMiniModes = True
      TempBackupFileName = ""
      MyFileName = ""
      TotalCost = 0
      UnspentPoints = 0
      TotalWeight = 0
      AgainstDisadLimit = 0
      MyName = ""
      MyPlayer = ""
      DateCreated = ""
      InPlay = False
      MyRace = ""
      ' The only text field given a non-empty default. New characters start as "Humanoid".
      DefaultBodyType = "Humanoid"
      MyDescription = ""
      MyNotes = ""
      MyHeight = ""
      MyWeight = ""
      MyAge = ""
      MyAppearance = ""
      pCurrentLoadout = ""
      CurrentLoad = 0
      EncumbranceLevel = 0
      pCurrentTransform = ""
      BaseSW = ""
      BaseSwDice = 0
      BaseSwAdds = 0
      BaseTH = ""
      BaseTHDice = 0
      BaseTHAdds = 0
      ParryIDKey = 0
      ParryUsing = ""
      ParryScore = 0
      BlockIDKey = 0
      BlockUsing = ""
      BlockScore = 0
      AllowUserTraitOrdering = False
      ShowCharacterTraitSymbols = False
      RenderNonLoadoutItemsInactive = False
      GrayOutInactiveItems = True
      IncludeUnassignedItemsInCurrentLoadout = False
      SheetViewPosition = New System.Drawing.PointF()
      SheetViewZoomFactor = 1

      ' Reads the name Library from the enclosing scope, since this overload has no Library
      ' parameter.
      MyLibrary = Library
      MyOwner = Nothing
      MyIDKey = 0
      InitializeData()
      InitStartupValues()
      ' Cleared last so the finished character starts not dirty, whatever the init steps may have
      ' set along the way.
      pDirty = False
   End Sub

   ''' <summary>
   ''' Standard constructor. Owner must not be Nothing, because its NextKey is read to assign this
   ''' character's ID key.
   ''' </summary>
   Public Sub New(ByVal Owner As GCASystem, ByVal Library As GCALibrary)
      MyIDKey = 0
      FileLoadingVersion = 0
      pDirty = False
      pDisplayDirty = False
      Substitutions = New Dictionary(Of String, Collection)
      UserTraitTabNames = New String(12) {}
      pFacingDB = New Integer(6) {}
      pLastKey = 0
      pRefreshList = New Boolean(12) {}
      pCount = New Integer(12) {}
      pCost = New Double(12) {}
      pListChanged = New Boolean(12) {}
      MyPortraitFile = ""
      MyPortraitImage = Nothing
      pBackgroundRefreshList = New Boolean(12) {}
      TestSchemaSet = New XmlSchemaSet()
      LoadingSaveData = False
      FirstToucher = Nothing
      ModeTags = New Collection
      TraitGrouping = New TraitListGroupingOptions(12) {}
      CachedBonuses = New Collection
      CachedConditionals = New Collection
      AllowMiniModes = True
      TempBackupFileName = ""
      MyFileName = ""
      TotalCost = 0
      UnspentPoints = 0
      TotalWeight = 0
      AgainstDisadLimit = 0
      MyName = ""
      MyPlayer = ""
      DateCreated = ""
      InPlay = False
      MyRace = ""
      DefaultBodyType = "Humanoid"
      MyDescription = ""
      MyNotes = ""
      MyHeight = ""
      MyWeight = ""
      MyAge = ""
      MyAppearance = ""
      pCurrentLoadout = ""
      CurrentLoad = 0
      EncumbranceLevel = 0
      pCurrentTransform = ""
      BaseSW = ""
      BaseSwDice = 0
      BaseSwAdds = 0
      BaseTH = ""
      BaseTHDice = 0
      BaseTHAdds = 0
      ParryIDKey = 0
      ParryUsing = ""
      ParryScore = 0
      BlockIDKey = 0
      BlockUsing = ""
      BlockScore = 0
      AllowUserTraitOrdering = False
      ShowCharacterTraitSymbols = False
      RenderNonLoadoutItemsInactive = False
      GrayOutInactiveItems = True
      IncludeUnassignedItemsInCurrentLoadout = False
      SheetViewPosition = New System.Drawing.PointF()
      SheetViewZoomFactor = 1

      MyLibrary = Library
      MyOwner = Owner
      ' Each character takes the owner's next key, so characters under one GCASystem get keys from
      ' a single source.
      MyIDKey = MyOwner.NextKey
      InitializeData()
      InitStartupValues()
      pDirty = False
   End Sub

   ''' <summary>
   ''' Same as the two-argument constructor, except that passing True skips InitStartupValues. Use
   ''' that when the caller will supply lists and log entries itself.
   ''' </summary>
   Public Sub New(ByVal Owner As GCASystem, ByVal Library As GCALibrary, ByVal DoNotInitStartupValues As Boolean)
      MyIDKey = 0
      FileLoadingVersion = 0
      pDirty = False
      pDisplayDirty = False
      Substitutions = New Dictionary(Of String, Collection)
      UserTraitTabNames = New String(12) {}
      pFacingDB = New Integer(6) {}
      pLastKey = 0
      pRefreshList = New Boolean(12) {}
      pCount = New Integer(12) {}
      pCost = New Double(12) {}
      pListChanged = New Boolean(12) {}
      MyPortraitFile = ""
      MyPortraitImage = Nothing
      pBackgroundRefreshList = New Boolean(12) {}
      TestSchemaSet = New XmlSchemaSet()
      LoadingSaveData = False
      FirstToucher = Nothing
      ModeTags = New Collection
      TraitGrouping = New TraitListGroupingOptions(12) {}
      CachedBonuses = New Collection
      CachedConditionals = New Collection
      AllowMiniModes = True
      TempBackupFileName = ""
      MyFileName = ""
      TotalCost = 0
      UnspentPoints = 0
      TotalWeight = 0
      AgainstDisadLimit = 0
      MyName = ""
      MyPlayer = ""
      DateCreated = ""
      InPlay = False
      MyRace = ""
      DefaultBodyType = "Humanoid"
      MyDescription = ""
      MyNotes = ""
      MyHeight = ""
      MyWeight = ""
      MyAge = ""
      MyAppearance = ""
      pCurrentLoadout = ""
      CurrentLoad = 0
      EncumbranceLevel = 0
      pCurrentTransform = ""
      BaseSW = ""
      BaseSwDice = 0
      BaseSwAdds = 0
      BaseTH = ""
      BaseTHDice = 0
      BaseTHAdds = 0
      ParryIDKey = 0
      ParryUsing = ""
      ParryScore = 0
      BlockIDKey = 0
      BlockUsing = ""
      BlockScore = 0
      AllowUserTraitOrdering = False
      ShowCharacterTraitSymbols = False
      RenderNonLoadoutItemsInactive = False
      GrayOutInactiveItems = True
      IncludeUnassignedItemsInCurrentLoadout = False
      SheetViewPosition = New System.Drawing.PointF()
      SheetViewZoomFactor = 1

      MyLibrary = Library
      MyOwner = Owner
      MyIDKey = MyOwner.NextKey
      InitializeData()
      ' When skipped, the skill types, damage list, categories and the rest are not built here.
      ' The creation log entry is not written either.
      If Not DoNotInitStartupValues Then
         InitStartupValues()
      End If
      pDirty = False
   End Sub

   ''' <summary>
   ''' Builds the character, then loads it from Filename according to its extension. FromBackup is
   ''' passed only to the .gca5 reader.
   ''' </summary>
   Public Sub New(ByVal Owner As GCASystem, ByVal Library As GCALibrary, ByVal Filename As String, Optional ByVal FromBackup As Boolean = False)
      MyIDKey = 0
      FileLoadingVersion = 0
      pDirty = False
      pDisplayDirty = False
      Substitutions = New Dictionary(Of String, Collection)
      UserTraitTabNames = New String(12) {}
      pFacingDB = New Integer(6) {}
      pLastKey = 0
      pRefreshList = New Boolean(12) {}
      pCount = New Integer(12) {}
      pCost = New Double(12) {}
      pListChanged = New Boolean(12) {}
      MyPortraitFile = ""
      MyPortraitImage = Nothing
      pBackgroundRefreshList = New Boolean(12) {}
      TestSchemaSet = New XmlSchemaSet()
      LoadingSaveData = False
      FirstToucher = Nothing
      ModeTags = New Collection
      TraitGrouping = New TraitListGroupingOptions(12) {}
      CachedBonuses = New Collection
      CachedConditionals = New Collection
      AllowMiniModes = True
      TempBackupFileName = ""
      MyFileName = ""
      TotalCost = 0
      UnspentPoints = 0
      TotalWeight = 0
      AgainstDisadLimit = 0
      MyName = ""
      MyPlayer = ""
      DateCreated = ""
      InPlay = False
      MyRace = ""
      DefaultBodyType = "Humanoid"
      MyDescription = ""
      MyNotes = ""
      MyHeight = ""
      MyWeight = ""
      MyAge = ""
      MyAppearance = ""
      pCurrentLoadout = ""
      CurrentLoad = 0
      EncumbranceLevel = 0
      pCurrentTransform = ""
      BaseSW = ""
      BaseSwDice = 0
      BaseSwAdds = 0
      BaseTH = ""
      BaseTHDice = 0
      BaseTHAdds = 0
      ParryIDKey = 0
      ParryUsing = ""
      ParryScore = 0
      BlockIDKey = 0
      BlockUsing = ""
      BlockScore = 0
      AllowUserTraitOrdering = False
      ShowCharacterTraitSymbols = False
      RenderNonLoadoutItemsInactive = False
      GrayOutInactiveItems = True
      IncludeUnassignedItemsInCurrentLoadout = False
      SheetViewPosition = New System.Drawing.PointF()
      SheetViewZoomFactor = 1

      MyLibrary = Library
      MyOwner = Owner
      MyIDKey = MyOwner.NextKey
      InitializeData()

      Dim FileExt As String = ""
      Dim FileNameOnly As String = ""
      ' Splits the path so that only the extension picks the reader below.
      modHelperFunctions.SepFileNameAndExtension(Filename, FileNameOnly, FileExt)

      ' Lowercased, so ".GCA5" and ".gca5" both match. Any other extension matches no case:
      ' nothing is read and no notice is shown.
      Select Case FileExt.ToLower
         Case ".gca4"
            ' The .gca4 reader is always called with True as its second argument. On failure the
            ' user is told, but construction still completes.
            If Not FileReadGCA4(Filename, True) Then
               modUIAssistance.Notify("Character NOT Loaded.", Priority.Red)
            End If
         Case ".gca5"
            ' On failure, a notice is raised and the constructor continues with whatever state the
            ' reader left.
            If Not FileReadGCA5(Filename, FromBackup, False) Then
               modUIAssistance.Notify("Character NOT Loaded.", Priority.Red)
            End If
      End Select

      ' Runs whether or not the file loaded. InitStartupValues runs only in FileReadGCA4 or a failed FileReadGCA5.
      InitCombinedCatList()
      pDirty = False
   End Sub

   ''' <summary>
   ''' Points the character at a different library and rebuilds the combined category list. Skill
   ''' types and the damage list copied by InitStartupValues are not rebuilt here.
   ''' </summary>
   Public Sub ChangeLibrary(ByVal Library As GCALibrary)
      MyLibrary = Library
      InitCombinedCatList()
   End Sub

   ''' <summary>
   ''' The VB Collection looks up by key, and keys compare without regard to case. So "Damage"
   ''' matches "damage" here.
   ''' </summary>
   Public Function IsModeTag(ByVal TagName As String) As Boolean
      If ModeTags.Contains(TagName) Then
         Return True
      End If
      Return False
   End Function

   ''' <summary>
   ''' Each tag is added with itself as its key, which is what lets IsModeTag test membership by
   ''' Contains.
   ''' </summary>
   Private Sub InitModeTagNames()
      ' Cleared first because adding an existing key to a Collection throws ArgumentException. A
      ' second call would fail without this.
      ModeTags.Clear()
      ModeTags.Add("mode", "mode")
      ModeTags.Add("notes", "notes")
      ModeTags.Add("itemnotes", "itemnotes")
      ModeTags.Add("damageistext", "damageistext")
      ModeTags.Add("minstbasedon", "minstbasedon")
      ModeTags.Add("damagebasedon", "damagebasedon")
      ModeTags.Add("reachbasedon", "reachbasedon")
      ModeTags.Add("lc", "lc")
      ModeTags.Add("acc", "acc")
      ModeTags.Add("armordivisor", "armordivisor")
      ModeTags.Add("break", "break")
      ModeTags.Add("damage", "damage")
      ModeTags.Add("dmg", "dmg")
      ModeTags.Add("damtype", "damtype")
      ModeTags.Add("minst", "minst")
      ModeTags.Add("parry", "parry")
      ModeTags.Add("radius", "radius")
      ModeTags.Add("rangehalfdam", "rangehalfdam")
      ModeTags.Add("rangemax", "rangemax")
      ModeTags.Add("reach", "reach")
      ModeTags.Add("rcl", "rcl")
      ModeTags.Add("rof", "rof")
      ModeTags.Add("shots", "shots")
      ModeTags.Add("skillused", "skillused")
      ModeTags.Add("characc", "characc")
      ModeTags.Add("chararmordivisor", "chararmordivisor")
      ModeTags.Add("charbreak", "charbreak")
      ModeTags.Add("chardamage", "chardamage")
      ModeTags.Add("chardamtype", "chardamtype")
      ModeTags.Add("charminst", "charminst")
      ModeTags.Add("charparry", "charparry")
      ModeTags.Add("charradius", "charradius")
      ModeTags.Add("charrangehalfdam", "charrangehalfdam")
      ModeTags.Add("charrangemax", "charrangemax")
      ModeTags.Add("charreach", "charreach")
      ModeTags.Add("charrcl", "charrcl")
      ModeTags.Add("charrof", "charrof")
      ModeTags.Add("charshots", "charshots")
      ModeTags.Add("charskillused", "charskillused")
      ModeTags.Add("charskillscore", "charskillscore")
      ModeTags.Add("charparryscore", "charparryscore")
      ModeTags.Add("chareffectivest", "chareffectivest")
      ModeTags.Add("bulk", "bulk")
      ModeTags.Add("charbulk", "charbulk")
      ModeTags.Add("stcap", "stcap")
      ModeTags.Add("scopeacc", "scopeacc")
      ModeTags.Add("charscopeacc", "charscopeacc")
      ModeTags.Add("uses", "uses")
      ModeTags.Add("uses_sections", "uses_sections")
      ModeTags.Add("uses_settings", "uses_settings")
      ModeTags.Add("uses_used", "uses_used")
      ModeTags.Add("charskillusedkey", "charskillusedkey")
      ModeTags.Add("malf", "malf")
      ModeTags.Add("charmalf", "charmalf")
      ModeTags.Add("charblockscore", "charblockscore")
      ModeTags.Add("vttmodenotes", "vttmodenotes")
      ModeTags.Add("minimode_damage", "minimode_damage")
      ModeTags.Add("minimode_damtype", "minimode_damtype")
      ModeTags.Add("minimode_armordivisor", "minimode_armordivisor")
      ModeTags.Add("minimode_radius", "minimode_radius")
   End Sub

   ''' <summary>
   ''' Sets up a brand-new character: writes a creation entry to the campaign log, clears pTL, then
   ''' builds each base table from the library. The work is bracketed by PushIndent and PopIndent so
   ''' progress lines from the steps print indented.
   ''' </summary>
   Public Sub InitStartupValues()
      modUIAssistance.WorkPrint("", Priority.None)
      modUIAssistance.WorkPrint("Initializing new character...", Priority.None)
      modHelperFunctions.PushIndent()

      Dim NewEntry As New LogEntry
      NewEntry.Caption = "Initial Character Creation"
      ' Records the engine version that created the character in its campaign log.
      NewEntry.Notes = "Character created using GURPS Character Assistant (" & modConstants.LongFormEngineVersion() & ")"
      Campaign.Log.Add(NewEntry)

      ' Each Init step gets False, so every one prints its own progress line.
      pTL = ""
      InitSkillTypes(False)
      InitBasicDamageList(False)
      InitDamageBreaks(False)
      InitCats(False)
      InitGroups(False)
      InitSymbols(False)
      InitBonusClasses(False)
      InitStats(False)

      ' Treats items not assigned to any loadout as a temporary loadout and calculates it, so its
      ' figures exist on a fresh character.
      Dim TempLoadout As LoadOut = LoadOuts.UnassignedItemsAsLoadout(Me)
      TempLoadout.Calculate()

      modHelperFunctions.PopIndent()
      modUIAssistance.WorkPrint("...new character ready.", Priority.None)
   End Sub

   ''' <summary>
   ''' Replaces SkillTypes with fresh SkillCosts objects built from the library's entries, so the
   ''' character holds its own instances rather than the library's. Quiet only suppresses the
   ''' progress line.
   ''' </summary>
   Public Sub InitSkillTypes(Optional ByVal Quiet As Boolean = False)
      If Not Quiet Then
         modUIAssistance.WorkPrint(modHelperFunctions.Indent() & "Initializing skill types...", Priority.None)
      End If

      ' A new list each call, so repeat calls discard any earlier entries instead of appending
      ' duplicates.
      SkillTypes = New List(Of SkillCosts)

      Dim NewType As SkillCosts
      ' Library order is kept, so positions match between the library and the character.
      For Each LibType As SkillCosts In MyLibrary.SkillTypes
         NewType = New SkillCosts
         NewType.Name = LibType.Name
         NewType.Costs = LibType.Costs
         NewType.BaseAdj = LibType.BaseAdj
         NewType.Adds = LibType.Adds
         NewType.DefaultStat = LibType.DefaultStat
         NewType.ZeroPointsOkay = LibType.ZeroPointsOkay
         NewType.SubZero = LibType.SubZero
         NewType.RelName = LibType.RelName
         ' Runs after all fields are copied, since it works from the values just assigned.
         NewType.CalcValues()
         SkillTypes.Add(NewType)
      Next
   End Sub

   ''' <summary>
   ''' Replaces BasicDamageList with one new BasicDamage per library entry, filled by the library
   ''' entry's CopyTo.
   ''' </summary>
   Public Sub InitBasicDamageList(Optional ByVal Quiet As Boolean = False)
      If Not Quiet Then
         modUIAssistance.WorkPrint(modHelperFunctions.Indent() & "Initializing basic damage list...", Priority.None)
      End If

      BasicDamageList = New List(Of BasicDamage)

      Dim i As Integer
      Dim NewDamage As BasicDamage
      Dim LibDamage As BasicDamage
      ' Indexed loop over 0 to Count - 1. An empty library list leaves the character with an empty
      ' list.
      For i = 0 To MyLibrary.BasicDamageList.Count - 1
         LibDamage = MyLibrary.BasicDamageList(i)
         NewDamage = New BasicDamage
         ' CopyTo fills the new object from the library entry, so each element added is a separate
         ' instance from the library's own.
         LibDamage.CopyTo(NewDamage)
         BasicDamageList.Add(NewDamage)
      Next
   End Sub

#End Region

End Class
