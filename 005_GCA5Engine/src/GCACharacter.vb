' Holds a character's identity, file names, dirty flags, per-item-type list state, tech level and
' tags. Identification members derive a string key from the integer ID, and setting the file name
' also derives a backup file path in the configured auto-backup folder. Updated and the
' DisplayDirty setter both mark the character dirty and raise RefreshDisplay, so listeners redraw
' after changes. The list properties read and write parallel arrays indexed by item type 1 through
' 12. The tag members copy the Tags entries into fresh dictionaries for callers.
#Region " Option Statements "

Option Explicit On
Option Infer On
Option Strict On

#End Region

Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Imports Schema = System.Xml.Schema
Imports XPath = System.Xml.XPath

<Serializable()> _
Partial Public Class GCACharacter
  Implements ITaggedObject

#Region "  Object Version  "

  Private Const ObjectVersion As Integer = 5
  Private Const FileVersion As Integer = 3

#Region "  Events and Event Delegates  "

  ''' <summary>
  ''' Raised by Updated and by the DisplayDirty setter after the character has been marked dirty.
  ''' </summary>
  Public Event RefreshDisplay As RefreshDisplayEventHandler
  Public Event ItemsChanged As ItemsChangedEventHandler
  Public Event DuplicateItemAdded As DuplicateItemAddedEventHandler
  Public Event Message As MessageEventHandler

  Public Event EditItem As EditItemEventHandler
  Public Event BuildItem As BuildItemEventHandler
  Public Event BuildCombo As BuildComboEventHandler

  Public Event ItemChoiceNeeded As ItemChoiceNeededEventHandler
  Public Event MultiChoiceNeeded As MultiChoiceNeededEventHandler
  Public Event SelectXNeeded As SelectXNeededEventHandler
  Public Event StillNeededItems As StillNeededItemsEventHandler
  Public Event ConfirmationNeeded As ConfirmationNeededEventHandler

#End Region

#End Region

#Region "  Fields  "

  Private charDeleteItemKeys As StringCollection
  Private charAddedItemsStack As SortedTraitCollection
  Private RecalcItems As SortedTraitCollection
  Private AutoResponses As StringCollection
  Private Substitutions As Dictionary(Of String, Collection)
  Private UserTraitTabNames() As String
  Private pQuickViewPath As String
  Private pOtherPD As String
  Private pOtherDR As String
  Private pFacingDB() As Integer
  Private pHexMask As String
  Private pDefenseBonus As Integer
  Private pActualStrikingSTAttributeUsed As String
  Private pLastKey As Long
  ''' <summary>
  ''' Together with pCount, pCost and pListChanged, this is indexed directly by item type in the
  ''' accessors below. Each array must be allocated with room for index 12 before those accessors
  ''' are used with a valid type.
  ''' </summary>
  Private pRefreshList() As Boolean
  Private pCount() As Integer
  Private pCost() As Double
  Private pListChanged() As Boolean
  Private pTL As String
  Private MyPortraitFile As String
  Private pBackgroundRefreshList() As Boolean
  ''' <summary>
  ''' Left out of serialization, so a deserialized character holds Nothing here.
  ''' </summary>
  <NonSerialized()> _
  Private TestSchemaSet As Schema.XmlSchemaSet

  Friend ChangeLog As Collection
  Public ReadOnly ModeTags As Collection
  Public Affects As SortedTraitCollection
  Public AffectedByBonuses As BonusCollection
  Public AffectedByConditionals As BonusCollection
  Public CachedTokens As TokenCollection
  Public DeletedItems As Collection
  Public Flags As Integer
  Public CachedBonuses As Collection
  Public CachedConditionals As Collection
  Public Bonuses As BonusCollection
  Public Conditionals As BonusCollection
  Public Taboos As Collection
  Public CombinedCats As SortedCatCollection
  Public Viewports As TraitViewportManager

  Private _TotalCost As Double
  Private _UnspentPoints As Double
  Private _TotalWeight As Double
  Private _AgainstDisadLimit As Double
  Private MyName As String
  Private MyPlayer As String
  Private _DateCreated As String
  Private _InPlay As Boolean
  Private MyRace As String
  Private _DefaultBodyImage As ImageReference
  Private _DefaultBody As Body
  Private _DefaultBodyType As String
  Private _DefaultHitTable As HitLocationTable
  Private MyDescription As String
  Private MyNotes As String
  Private MyHeight As String
  Private MyWeight As String
  Private MyAge As String
  Private MyAppearance As String
  Private pCurrentLoadout As String
  Private _CurrentLoad As Double
  Private _EncumbranceLevel As Integer
  Private pCurrentTransform As String
  Private _BaseSW As String
  Private _BaseSwDice As Long
  Private _BaseSwAdds As Long
  Private _BaseTH As String
  Private _BaseTHDice As Long
  Private _BaseTHAdds As Long
  Private _ParryIDKey As Long
  Private _ParryUsing As String
  Private _ParryScore As Integer
  Private _BlockIDKey As Long
  Private _BlockUsing As String
  Private _BlockScore As Integer
  Private _Settings As LibrarySettings
  Private _AllowUserTraitOrdering As Boolean
  Private _ShowCharacterTraitSymbols As Boolean
  Private _RenderNonLoadoutItemsInactive As Boolean
  Private _GrayOutInactiveItems As Boolean
  Private _IncludeUnassignedItemsInCurrentLoadout As Boolean
  Private _SheetViewPosition As PointF
  Private _SheetViewZoomFactor As Single

#End Region

#Region "  Identification  "

  Private MyIDKey As Integer

  Private FileLoadingVersion As Integer
  Friend FirstToucher As GCATrait

  Private pDisplayDirty As Boolean

  Public ReadOnly Property IDKey() As Integer
    Get
      Return MyIDKey
    End Get
  End Property

  ''' <summary>
  ''' Prefixes the integer ID with "GCA5:", so IDKey 7 gives "GCA5:7". CollectionKey returns the
  ''' same string.
  ''' </summary>
  Public ReadOnly Property CharacterKey() As String
    Get
      Return "GCA5:" & MyIDKey
    End Get
  End Property

  Public ReadOnly Property CollectionKey() As String
    Get
      Return CharacterKey
    End Get
  End Property

  Private _AllowMiniModes As Boolean
  Public Property AllowMiniModes() As Boolean
    Get
      Return _AllowMiniModes
    End Get
    Set(ByVal value As Boolean)
      _AllowMiniModes = value
    End Set
  End Property

  Private MyOwner As GCASystem

  Private _TempBackupFileName As String
  Public Property TempBackupFileName() As String
    Get
      Return _TempBackupFileName
    End Get
    Set(ByVal value As String)
      _TempBackupFileName = value
    End Set
  End Property

  Private _MyFileName As String
  Public Property MyFileName() As String
    Get
      Return _MyFileName
    End Get
    Set(ByVal value As String)
      _MyFileName = value
    End Set
  End Property
  ''' <summary>
  ''' Besides storing the path, the setter takes its file-name part and, if that is not blank,
  ''' builds TempBackupFileName by plain concatenation with EngineConfig.AutoBackupFolder, adding
  ''' ".gca5" when missing. For example, "Bob" becomes the folder path followed by "Bob.gca5". A
  ''' blank name part leaves the previous backup name in place.
  ''' </summary>
  Public Property FileName() As String
    Get
      Return MyFileName
    End Get
    Set(ByVal value As String)
      Dim shortName As String = ""

      MyFileName = value

      shortName = My.Computer.FileSystem.GetName(MyFileName)
      If Not shortName.Trim = "" Then
        TempBackupFileName = EngineConfig.AutoBackupFolder & shortName
        If Not TempBackupFileName.EndsWith(".gca5") Then
          TempBackupFileName = TempBackupFileName & ".gca5"
        End If
      End If

    End Set
  End Property

  Public ReadOnly Property Library() As GCALibrary
    Get
      Return MyLibrary
    End Get
  End Property

  ''' <summary>
  ''' Marks the character dirty and notifies RefreshDisplay listeners, without running Calculate.
  ''' </summary>
  Public Sub Updated()
    pDirty = True
    RaiseEvent RefreshDisplay(Me)
  End Sub
  Public ReadOnly Property Dirty() As Boolean
    Get
      Return pDirty
    End Get
  End Property

  Public Property DisplayDirty() As Boolean
    Get
      Return pDisplayDirty
    End Get
    Set(ByVal value As Boolean)
      ' Calculate runs before the flag is stored and the event is raised, so handlers see freshly
      ' computed values. pDirty is set even when the new value is False.
      Calculate()

      pDisplayDirty = value
      pDirty = True

      RaiseEvent RefreshDisplay(Me)
    End Set
  End Property

#End Region

#Region "  Lists  "

  ''' <summary>
  ''' Default property, so a character can be indexed by item type directly. Types outside 1 to 12
  ''' read as False and writes to them are ignored. A valid write also marks the character dirty.
  ''' </summary>
  Default Public Property ListChanged(ByVal ItemType As Integer) As Boolean
    Get
      If ItemType < 1 OrElse ItemType > 12 Then
        Return False
      End If
      Return pListChanged(ItemType)
    End Get
    Set(ByVal value As Boolean)
      If ItemType < 1 OrElse ItemType > 12 Then
        Exit Property
      End If
      pListChanged(ItemType) = value
      pDirty = True
    End Set
  End Property

  Public Property RefreshList(ByVal ItemType As Integer) As Boolean
    Get
      If ItemType < 1 OrElse ItemType > 12 Then
        Return False
      End If
      Return pRefreshList(ItemType)
    End Get
    Set(ByVal value As Boolean)
      If ItemType < 1 OrElse ItemType > 12 Then
        Exit Property
      End If
      ' Unlike ListChanged, a valid write here also sets the display-dirty flag, but it does not
      ' call Calculate or raise RefreshDisplay.
      pRefreshList(ItemType) = value
      pDirty = True
      pDisplayDirty = True
    End Set
  End Property

  ''' <summary>
  ''' Widens the stored Integer count to Long. Out-of-range types return 0 rather than failing.
  ''' </summary>
  Public ReadOnly Property Count(ByVal ItemType As Integer) As Long
    Get
      If ItemType < 1 OrElse ItemType > 12 Then
        Return 0
      End If
      Return pCount(ItemType)
    End Get
  End Property

  ''' <summary>
  ''' Same 1 to 12 guard as Count, returning 0 for any other item type.
  ''' </summary>
  Public ReadOnly Property Cost(ByVal ItemType As Integer) As Double
    Get
      If ItemType < 1 OrElse ItemType > 12 Then
        Return 0
      End If
      Return pCost(ItemType)
    End Get
  End Property

  Public Property TL() As String
    Get
      ' An empty stored value means no override. The score is then read from the item named "Tech
      ' Level", whose position counts as found only when above zero. If no such item exists the
      ' result is "0". Assigning "" switches back to this lookup.
      If pTL = "" Then
        Dim position As Integer = ItemPositionByNameAndExt("Tech Level", 1, 0)
        If position > 0 Then
          Return Items(position).DisplayScore
        End If
        Return "0"
      End If
      Return pTL
    End Get
    Set(ByVal value As String)
      pTL = value
    End Set
  End Property

  Public ReadOnly Property LastKey() As Long
    Get
      Return pLastKey
    End Get
  End Property

#End Region

#Region "  Tags  "

  ''' <summary>
  ''' Replaces the whole tag set at once rather than merging it with the existing tags.
  ''' </summary>
  Public Sub SetNewTagDictionary(ByVal NewTagData As Dictionary(Of String, String))
    Tags = NewTagData
  End Sub

  ''' <summary>
  ''' Builds a new dictionary on every call. Adding or removing entries in the result does not
  ''' change the character's own tags.
  ''' </summary>
  Public ReadOnly Property TagDictionary() As Dictionary(Of String, String)
    Get
      Dim tag As KeyValuePair(Of String, String)
      Dim result As New Dictionary(Of String, String)
      For Each tag In Tags
        result.Add(tag.Key, tag.Value)
      Next
      Return result
    End Get
  End Property

  ''' <summary>
  ''' Implements the ITaggedObject member by building the same entry-by-entry copy of Tags as
  ''' TagDictionary.
  ''' </summary>
  Public ReadOnly Property TagDictionaryExpanded() As Dictionary(Of String, String) Implements ITaggedObject.TagDictionaryExpanded
    Get
      Dim tag As KeyValuePair(Of String, String)
      Dim result As New Dictionary(Of String, String)
      For Each tag In Tags
        result.Add(tag.Key, tag.Value)
      Next
      Return result
    End Get
  End Property

#End Region

End Class
