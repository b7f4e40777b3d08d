' Exposes a character's stored values through typed properties and through a string-keyed tag
' interface used to read and write them by name. TagItem lowercases the tag and maps known names
' and their aliases onto properties, campaign totals, per-list refresh flags, counts and costs.
' Tags it does not recognise fall through to the Tags collection. The Name, Player and Race
' setters cap input at 200 characters, and they, CampaignName, Description and Notes call Updated
' only when the value actually changes. Body, body type, body image and hit table come from the
' current loadout when LoadOuts holds it, and otherwise from the default fields.
Option Strict Off
Option Explicit On

Partial Public Class GCACharacter
 Implements ITaggedObject

#Region "Variables"
#Region "protected working variables"
 ' Actually, it IS possible to have OtherPD and OtherDR > 0 (SEE bf201OB2)
 'Locally managed variables
#End Region
#Region "public working variables"
 ' Flags bit usage:
 ' &H00000001 - Changed since last Save
 ' &H00000010 - Changed since last Save (for Cost, Weight, etc)
 ' &H00000100 - Racial optional abilities automatically taken: Height/Weight
 ' &H00000200 - Racial optional abilities automatically taken: Skin Color
 ' &H00010000 - Is a Randomly Generated character (else NOT)
 ' &H00100000 - Automatically apply Age-based disadvantages
 ' The next three get/set straight from the file
 ' Limits and over-limits
#End Region

 'The following variables get/set straight from the file
#End Region

#Region "Variable Set/Gets"
#Region "ITaggedObject"
 ''' <summary>
 ''' Reads and writes character values by tag name, so callers can use a single string key instead
 ''' of a typed property. Numeric and Boolean values come back through ToString. Several tags have
 ''' aliases that hit the same branch, such as "db" and "defensebonus".
 ''' </summary>
 Public Property TagItem(ByVal Tag As String) As String Implements ITaggedObject.TagItem
   Get
     ' Lowercasing makes every match case-insensitive and matches the lowercase keys the setter
     ' writes into Tags. For example, setting "MyTag" stores the value under "mytag", so a later
     ' read of "MYTAG" finds it.
     Dim aTag As String = Tag.ToLower
     Select Case aTag
       Case "lastkey"
         Return LastKey.ToString
       Case "name"
         Return Name
       Case "player"
         Return Player
       Case "campaign", "campaignname"
         Return CampaignName
       Case "race"
         Return Race
       Case "bodytype"
         Return BodyType
       Case "campaigntl", "basetl"
         Return Campaign.BaseTL
       Case "campaigntotalmoney"
         Return Campaign.TotalMoney.ToString
       Case "campaigntotalpoints"
         Return Campaign.TotalPoints.ToString
       Case "campaignothermoney"
         Return Campaign.OtherMoney.ToString
       Case "campaignotherpoints"
         Return Campaign.OtherPoints.ToString
       Case "campaignloggedmoney"
         Return Campaign.LoggedMoney.ToString
       Case "campaignloggedpoints"
         Return Campaign.LoggedPoints.ToString
       Case "height"
         Return Height
       Case "weight"
         Return Weight
       Case "age"
         Return Age
       Case "appearance"
         Return Appearance
       Case "datecreated"
         Return DateCreated
       Case "portrait"
         Return Portrait
       Case "inplay"
         Return InPlay.ToString
       Case "description"
         Return Description
       Case "notes"
         Return Notes
       Case "flexfile", "charactersheet"
         Return pPrintSheet
       Case "quickview", "sheetview"
         Return pQuickView
       Case "exportsheet"
         Return pExportSheet
       Case "refreshstats"
         Return RefreshList(GCAModifier.modSources.Stats).ToString
       Case "refreshcultures"
         Return RefreshList(GCAModifier.modSources.Cultures).ToString
       Case "refreshlanguages"
         Return RefreshList(GCAModifier.modSources.Languages).ToString
       Case "refreshfeatures"
         Return RefreshList(GCAModifier.modSources.Features).ToString
       Case "refreshads"
         Return RefreshList(GCAModifier.modSources.Ads).ToString
       Case "refreshperks"
         Return RefreshList(GCAModifier.modSources.Perks).ToString
       Case "refreshdisads"
         Return RefreshList(GCAModifier.modSources.Disads).ToString
       Case "refreshquirks"
         Return RefreshList(GCAModifier.modSources.Quirks).ToString
       Case "refreshskills"
         Return RefreshList(GCAModifier.modSources.Skills).ToString
       Case "refreshspells"
         Return RefreshList(GCAModifier.modSources.Spells).ToString
       Case "refreshequipment"
         Return RefreshList(GCAModifier.modSources.DollarCost).ToString
       Case "refreshpackages"
         Return RefreshList(GCAModifier.modSources.Packages).ToString
       Case "statcount"
         Return Count(GCAModifier.modSources.Stats).ToString
       Case "culturecount"
         Return Count(GCAModifier.modSources.Cultures).ToString
       Case "languagecount"
         Return Count(GCAModifier.modSources.Languages).ToString
       Case "featurecount"
         Return Count(GCAModifier.modSources.Features).ToString
       Case "adcount"
         Return Count(GCAModifier.modSources.Ads).ToString
       Case "perkcount"
         Return Count(GCAModifier.modSources.Perks).ToString
       Case "disadcount"
         Return Count(GCAModifier.modSources.Disads).ToString
       Case "quirkcount"
         Return Count(GCAModifier.modSources.Quirks).ToString
       Case "skillcount"
         Return Count(GCAModifier.modSources.Skills).ToString
       Case "spellcount"
         Return Count(GCAModifier.modSources.Spells).ToString
       Case "equipmentcount"
         Return Count(GCAModifier.modSources.DollarCost).ToString
       Case "packagecount"
         Return Count(GCAModifier.modSources.Packages).ToString
       Case "statcost"
         Return Cost(GCAModifier.modSources.Stats).ToString
       Case "culturecost"
         Return Cost(GCAModifier.modSources.Cultures).ToString
       Case "languagecost"
         Return Cost(GCAModifier.modSources.Languages).ToString
       Case "featurecost"
         Return Cost(GCAModifier.modSources.Features).ToString
       Case "adcost"
         Return Cost(GCAModifier.modSources.Ads).ToString
       Case "perkcost"
         Return Cost(GCAModifier.modSources.Perks).ToString
       Case "disadcost"
         Return Cost(GCAModifier.modSources.Disads).ToString
       Case "quirkcost"
         Return Cost(GCAModifier.modSources.Quirks).ToString
       Case "skillcost"
         Return Cost(GCAModifier.modSources.Skills).ToString
       Case "spellcost"
         Return Cost(GCAModifier.modSources.Spells).ToString
       Case "dollarcost", "equipmentcost"
         Return Cost(GCAModifier.modSources.DollarCost).ToString
       Case "packagecost"
         Return Cost(GCAModifier.modSources.Packages).ToString
       Case "totalcost"
         Return TotalCost.ToString
       Case "unspentpoints"
         Return UnspentPoints.ToString
       Case "againstdisadlimit"
         Return AgainstDisadLimit.ToString
       Case "totalweight"
         Return TotalWeight.ToString
       Case "currentload"
         Return CurrentLoad.ToString
       Case "currentloadout", "loadout"
         Return CurrentLoadout
       Case "encumbrancelevel", "enclevel"
         Return EncumbranceLevel.ToString
       Case "encumbrancemovefactor", "encmoveadj", "encmovefactor", "encumbrancemoveadjustment"
         Return EncumbranceMoveAdjustment()
       Case "basesw"
         Return BaseSW
       Case "baseswdice"
         Return BaseSwDice.ToString
       Case "baseswadds"
         Return BaseSwAdds.ToString
       Case "baseth"
         Return BaseTH
       Case "basethdice"
         Return BaseTHDice.ToString
       Case "basethadds"
         Return BaseTHAdds.ToString
       Case "level", "score"
         ' Level and score are fixed at "1" here. The setter has no case for these tags, so a
         ' written value goes into Tags, but this branch answers any read before the Tags fallback
         ' is reached.
         Return "1"
       Case "defensebonus", "db"
         Return pDefenseBonus.ToString
       Case "random", "randomized", "randomize"
         ' Bit &H10000 of Flags marks a randomly generated character, as the flag notes above say.
         ' For example, Flags = &H10001 masks to &H10000, which is nonzero, so the result is "1".
         ' Flags = &H00101 masks to 0, so the result is "0".
         If (Flags And &H10000) <> 0 Then
           Return "1"
         Else
           Return "0"
         End If
       Case Else
         ' Any tag not named above is looked up in Tags, and a missing key gives an empty string
         ' rather than an error.
         If Tags.ContainsKey(aTag) Then Return Tags(aTag)
         Return ""
     End Select
   End Get
   Set(ByVal TagValue As String)
     ' Turning Nothing into an empty string lets Trim run without failing. Only the Tags fallback
     ' stores the trimmed sValue. Named properties receive the untrimmed TagValue.
     If TagValue Is Nothing Then TagValue = ""
     Dim sValue As String = TagValue.Trim
     Dim aTag As String = Tag.ToLower
     Select Case aTag
       ' Each empty Case branch absorbs writes to a read-only tag. Without these branches, such
       ' writes would reach Case Else and be stored in Tags. The Get side would still ignore them,
       ' because its own branch answers first.
       Case "lastkey"
         'Do Nothing
         ' read-only
       Case "name"
         Name = TagValue
       Case "player"
         Player = TagValue
       Case "campaign", "campaignname"
         CampaignName = TagValue
       Case "race"
         Race = TagValue
       Case "bodytype"
         ' Writing "bodytype" sets DefaultBodyType. Reading "bodytype" returns BodyType, which
         ' comes from the current loadout's body or from DefaultBody, so a written value may not
         ' be what a later read returns.
         DefaultBodyType = TagValue
       Case "height"
         Height = TagValue
       Case "weight"
         Weight = TagValue
       Case "age"
         Age = TagValue
       Case "appearance"
         Appearance = TagValue
       Case "datecreated"
         DateCreated = TagValue
       Case "portrait"
         Portrait = TagValue
       Case "inplay"
         ' CBool accepts "True" or "False" and numeric strings, where any nonzero number is True.
         ' Any other text raises an InvalidCastException.
         InPlay = CBool(TagValue)
       Case "description"
         Description = TagValue
       Case "notes"
         Notes = TagValue
       Case "flexfile", "charactersheet"
         pPrintSheet = TagValue
       Case "quickview", "sheetview"
         pQuickView = TagValue
       Case "exportsheet"
         pExportSheet = TagValue
       Case "refreshstats"
         ' Each refresh tag sets the indexed RefreshList entry for one list source. Equipment uses
         ' the DollarCost source, both here and in its count and cost tags.
         RefreshList(GCAModifier.modSources.Stats) = CBool(TagValue)
       Case "refreshcultures"
         RefreshList(GCAModifier.modSources.Cultures) = CBool(TagValue)
       Case "refreshlanguages"
         RefreshList(GCAModifier.modSources.Languages) = CBool(TagValue)
       Case "refreshfeatures"
         RefreshList(GCAModifier.modSources.Features) = CBool(TagValue)
       Case "refreshads"
         RefreshList(GCAModifier.modSources.Ads) = CBool(TagValue)
       Case "refreshperks"
         RefreshList(GCAModifier.modSources.Perks) = CBool(TagValue)
       Case "refreshdisads"
         RefreshList(GCAModifier.modSources.Disads) = CBool(TagValue)
       Case "refreshquirks"
         RefreshList(GCAModifier.modSources.Quirks) = CBool(TagValue)
       Case "refreshskills"
         RefreshList(GCAModifier.modSources.Skills) = CBool(TagValue)
       Case "refreshspells"
         RefreshList(GCAModifier.modSources.Spells) = CBool(TagValue)
       Case "refreshequipment"
         RefreshList(GCAModifier.modSources.DollarCost) = CBool(TagValue)
       Case "refreshpackages"
         RefreshList(GCAModifier.modSources.Packages) = CBool(TagValue)
         ' counts are read-only
       Case "statcount"
       Case "adcount"
       Case "perkcount"
       Case "disadcount"
       Case "quirkcount"
       Case "skillcount"
       Case "spellcount"
       Case "equipmentcount"
       Case "packagecount"
         ' costs are read-only
       Case "statcost"
       Case "adcost"
       Case "perkcost"
       Case "disadcost"
       Case "quirkcost"
       Case "skillcost"
       Case "spellcost"
       Case "dollarcost", "equipmentcost"
       Case "packagecost"
       Case "totalcost"
         ' CDbl parses using the current culture and throws on text that is not numeric. An empty
         ' string, which is what Nothing becomes above, does not convert either.
         TotalCost = CDbl(TagValue)
       Case "unspentpoints"
         UnspentPoints = CDbl(TagValue)
       Case "againstdisadlimit"
         AgainstDisadLimit = CDbl(TagValue)
         ' totalweight and currentload are read-only
       Case "totalweight"
       Case "currentload"
       Case "currentloadout", "loadout"
         ' encumbrance Level and moveAdj are read-only
       Case "encumbrancelevel", "enclevel"
       Case "encumbrancemovefactor", "encumbrancemoveadjustment", "encmovefactor", "encmoveadj"
       Case "basesw"
         BaseSW = TagValue
       Case "baseswdice"
         ' CLng rounds fractional text to the nearest even integer. For example, "2.5" becomes 2
         ' and "3.5" becomes 4.
         BaseSwDice = CLng(TagValue)
       Case "baseswadds"
         BaseSwAdds = CLng(TagValue)
       Case "baseth"
         BaseTH = TagValue
       Case "basethdice"
         BaseTHDice = CLng(TagValue)
       Case "basethadds"
         BaseTHAdds = CLng(TagValue)
         ' random generated flag is read-only
       Case "random", "randomized", "randomize"
       Case Else
         ' The trimmed value overwrites an existing key or adds a new one, so each lowercased tag
         ' keeps exactly one value.
         If Tags.ContainsKey(aTag) Then
           Tags(aTag) = sValue
         Else
           Tags.Add(aTag, sValue)
         End If
     End Select
   End Set
 End Property
#End Region
#Region "Point and Weight Totals"
 ''' <summary>
 ''' Plain stored point total. It is not recalculated here, and TotalPoints simply returns it.
 ''' </summary>
 Public Property TotalCost() As Double
   Get
     Return _TotalCost
   End Get
   Set(ByVal Value As Double)
     _TotalCost = Value
   End Set
 End Property
 ''' <summary>
 ''' Alias of TotalCost, so both names always report the same figure.
 ''' </summary>
 Public ReadOnly Property TotalPoints() As Double
   Get
     Return TotalCost
   End Get
 End Property
 Public Property UnspentPoints() As Double
   Get
     Return _UnspentPoints
   End Get
   Set(ByVal Value As Double)
     _UnspentPoints = Value
   End Set
 End Property
 Public Property TotalWeight() As Double
   Get
     Return _TotalWeight
   End Get
   Set(ByVal Value As Double)
     _TotalWeight = Value
   End Set
 End Property
 Public Property AgainstDisadLimit() As Double
   Get
     Return _AgainstDisadLimit
   End Get
   Set(ByVal Value As Double)
     _AgainstDisadLimit = Value
   End Set
 End Property
#End Region
#Region "Campaign Information"
 ''' <summary>
 ''' Input longer than 200 characters is cut to its first 200 before the comparison. For example, a
 ''' 250-character value whose first 200 characters equal the current name counts as unchanged and
 ''' does not call Updated. Updated runs after the assignment, so it sees the new name.
 ''' </summary>
 Public Property Name() As String
   Get
     Return MyName
   End Get
   Set(ByVal Value As String)
     Dim aNewName As Boolean = False
     If Value.Length > 200 Then Value = Left$(Value, 200)
     If Value <> MyName Then aNewName = True
     MyName = Value
     If aNewName Then Me.Updated()
   End Set
 End Property
 Public Property Player() As String
   Get
     Return MyPlayer
   End Get
   Set(ByVal Value As String)
     Dim aNewPlayer As Boolean = False
     If Value.Length > 200 Then Value = Left$(Value, 200)
     If Value <> MyPlayer Then aNewPlayer = True
     MyPlayer = Value
     If aNewPlayer Then Me.Updated()
   End Set
 End Property
 ''' <summary>
 ''' The name is stored on the Campaign object, not on the character itself, and no length cap is
 ''' applied to it.
 ''' </summary>
 Public Property CampaignName() As String
   Get
     Return Campaign.Name
   End Get
   Set(ByVal Value As String)
     Dim aNewCampaign As Boolean = False
     If Value <> Campaign.Name Then aNewCampaign = True
     Campaign.Name = Value
     If aNewCampaign Then Me.Updated()
   End Set
 End Property
 ''' <summary>
 ''' This setter, like Portrait and InPlay, stores its value without calling Updated.
 ''' </summary>
 Public Property DateCreated() As String
   Get
     Return _DateCreated
   End Get
   Set(ByVal Value As String)
     _DateCreated = Value
   End Set
 End Property
 Public Property Portrait() As String
   Get
     Return MyPortraitFile
   End Get
   Set(ByVal Value As String)
     ' The bitmap is loaded only when the file name differs from the current one, so setting the
     ' same name again does not reload it. The comparison has to happen before MyPortraitFile is
     ' overwritten.
     If MyPortraitFile <> Value Then
       MyPortraitImage = GetBitmapImage(Value) ' cache the new image
     End If
     MyPortraitFile = Value
   End Set
 End Property
 ''' <summary>
 ''' Replaces the cached image directly, without changing Portrait's file name. A later change of
 ''' Portrait loads a new image over it.
 ''' </summary>
 Public Property PortraitImage() As System.Drawing.Bitmap
   Get
     Return MyPortraitImage
   End Get
   Set(ByVal Value As Drawing.Bitmap)
     MyPortraitImage = Value
   End Set
 End Property
 Public Property InPlay() As Boolean
   Get
     Return _InPlay
   End Get
   Set(ByVal Value As Boolean)
     _InPlay = Value
   End Set
 End Property
#End Region
#Region "Combat Environment"
 ''' <summary>
 ''' Adds the player in parentheses only when one is set. For example, Name "Hero" with Player "Sam"
 ''' gives "Hero (Sam)", and an empty Player gives just "Hero".
 ''' </summary>
 Public ReadOnly Property FullName() As String
   Get
     If Player <> "" Then
       Return Name & " (" & Player & ")"
     Else
       Return Name
     End If
   End Get
 End Property
#End Region
#Region "Shield"
 ''' <summary>
 ''' Only facings 1 to 6 are stored. Any other index reads as 0 and ignores writes, so index 0 or 7
 ''' never touches pFacingDB.
 ''' </summary>
 Public Property ShieldFacingDB(ByVal index As Integer) As Integer
   Get
     If index > 0 AndAlso index < 7 Then Return pFacingDB(index)
     Return 0
   End Get
   Set(ByVal Value As Integer)
     If index > 0 AndAlso index < 7 Then pFacingDB(index) = Value
   End Set
 End Property
 Public Property ShieldFacingHexMask() As String
   Get
     Return pHexMask
   End Get
   Set(ByVal value As String)
     pHexMask = value
   End Set
 End Property
#End Region
#Region "Other DR/DB"
 Public Property OtherDR() As String
   Get
     Return pOtherDR
   End Get
   Set(ByVal Value As String)
     pOtherDR = Value
   End Set
 End Property
 ''' <summary>
 ''' OtherDB reads and writes the pOtherPD field.
 ''' </summary>
 Public Property OtherDB() As String
   Get
     Return pOtherPD
   End Get
   Set(ByVal Value As String)
     pOtherPD = Value
   End Set
 End Property
#End Region
#Region "DB And Minimum Strength"
 ''' <summary>
 ''' DefenseBonus and DB both return pDefenseBonus, the same value that the "defensebonus" and "db"
 ''' tags report.
 ''' </summary>
 Public Function DefenseBonus() As Integer
   Return pDefenseBonus
 End Function
 Public Function DB() As Integer
   Return pDefenseBonus
 End Function
 Public Function ActualStrikingSTAttributeUsed() As String
   Return pActualStrikingSTAttributeUsed
 End Function
#End Region
#Region "GURPS Life Module Variables"
 Public Property Race() As String
   Get
     Return MyRace
   End Get
   Set(ByVal Value As String)
     Dim aNewRace As Boolean = False
     If Value.Length > 200 Then Value = Left$(Value, 200)
     If Value <> MyRace Then aNewRace = True
     MyRace = Value
     If aNewRace Then Me.Updated()
   End Set
 End Property
 Public Property DefaultBodyImage() As ImageReference
   Get
     Return _DefaultBodyImage
   End Get
   Set(ByVal value As ImageReference)
     _DefaultBodyImage = value
   End Set
 End Property
 ''' <summary>
 ''' Uses the current loadout's body image when LoadOuts contains pCurrentLoadout, and
 ''' DefaultBodyImage otherwise. BodyImageIsEmbedded, BodyImageFile and BodyImage all read through
 ''' this property, so they follow the active loadout.
 ''' </summary>
 Public ReadOnly Property ActiveBodyImage() As ImageReference
   Get
     If LoadOuts.Contains(pCurrentLoadout) Then Return LoadOuts.Item(pCurrentLoadout).BodyImage
     Return DefaultBodyImage
   End Get
 End Property
 Public ReadOnly Property BodyImageIsEmbedded() As Boolean
   Get
     Return ActiveBodyImage.IsEmbedded
   End Get
 End Property
 Public ReadOnly Property BodyImageFile() As String
   Get
     Return ActiveBodyImage.FullyQualifiedFileName
   End Get
 End Property
 Public ReadOnly Property BodyImage() As Drawing.Bitmap
   Get
     Return ActiveBodyImage.Image
   End Get
 End Property
 Public Property DefaultBody() As Body
   Get
     Return _DefaultBody
   End Get
   Set(ByVal value As Body)
     _DefaultBody = value
   End Set
 End Property
 Public Property DefaultBodyType() As String
   Get
     Return _DefaultBodyType
   End Get
   Set(ByVal value As String)
     _DefaultBodyType = value
   End Set
 End Property
 ''' <summary>
 ''' Follows the same loadout-or-default rule as Body, returning only the body's name. This is the
 ''' value the "bodytype" tag reads.
 ''' </summary>
 Public ReadOnly Property BodyType() As String
   Get
     If LoadOuts.Contains(pCurrentLoadout) Then Return LoadOuts.Item(pCurrentLoadout).Body.Name
     Return DefaultBody.Name
   End Get
 End Property
 Public ReadOnly Property Body() As Body
   Get
     If LoadOuts.Contains(pCurrentLoadout) Then Return LoadOuts.Item(pCurrentLoadout).Body
     Return DefaultBody
   End Get
 End Property
 Public Property DefaultHitTable() As HitLocationTable
   Get
     Return _DefaultHitTable
   End Get
   Set(ByVal value As HitLocationTable)
     _DefaultHitTable = value
   End Set
 End Property
 ''' <summary>
 ''' The hit table follows the active loadout in the same way, falling back to DefaultHitTable.
 ''' </summary>
 Public ReadOnly Property HitTable() As HitLocationTable
   Get
     If LoadOuts.Contains(pCurrentLoadout) Then Return LoadOuts.Item(pCurrentLoadout).HitTable
     Return DefaultHitTable
   End Get
 End Property
 ''' <summary>
 ''' Unlike Name, Description has no length cap. Updated fires only when the text changes.
 ''' </summary>
 Public Property Description() As String
   Get
     Return MyDescription
   End Get
   Set(ByVal Value As String)
     Dim aNewDescription As Boolean = False
     If Value <> MyDescription Then aNewDescription = True
     MyDescription = Value
     If aNewDescription Then Me.Updated()
   End Set
 End Property
 ''' <summary>
 ''' Follows the same change-detection rule as Description: no cap, and Updated runs only on a real
 ''' change.
 ''' </summary>
 Public Property Notes() As String
   Get
     Return MyNotes
   End Get
   Set(ByVal Value As String)
     Dim aNewNote As Boolean = False
     If Value <> MyNotes Then aNewNote = True
     MyNotes = Value
     If aNewNote Then Me.Updated()
   End Set
 End Property
#End Region
#End Region
End Class
