' Plain settings holders whose properties carry values in and results out, such as cancel flags,
' chosen items and point totals, plus a few small data types. Only a few members do more than
' store a value. DamageBreak writes its three integers as a "damagebreak" XML element and reads
' them back from one. DialogOptions_StillNeeded wraps traits in StillNeedsItem entries that
' collect nonblank OR-block strings. DialogOptions_Templates saves and restores six of its
' properties through a SettingsManager under one section name. FieldObject keeps rectangle edges
' and extents, deriving a missing edge or extent when a related one is set.
Option Explicit On
Option Infer Off
Imports System.Drawing
Imports System.Xml

''' <summary>
''' Three integers that CopyTo, XMLWrite and XMLRead move as one unit; XMLWrite's element names are
''' the ones XMLRead matches.
''' </summary>
<Serializable()> _
Public Class DamageBreak
	Public Sub New()
	End Sub
	Private _Break As Integer = 0
	Private _AddDice As Integer = 0
	Private _Subtract As Integer = 0
	Public Property [Break]() As Integer
		Get
			Return _Break
		End Get
		Set(ByVal value As Integer)
			_Break = value
		End Set
	End Property
	Public Property AddDice() As Integer
		Get
			Return _AddDice
		End Get
		Set(ByVal value As Integer)
			_AddDice = value
		End Set
	End Property
	Public Property Subtract() As Integer
		Get
			Return _Subtract
		End Get
		Set(ByVal value As Integer)
			_Subtract = value
		End Set
	End Property
	''' <summary>
	''' Overwrites all three values on Target, so Target must not be Nothing or the first assignment
	''' throws NullReferenceException.
	''' </summary>
	Public Sub CopyTo(ByVal Target As DamageBreak)
		Target.Break = [Break]
		Target.AddDice = AddDice
		Target.Subtract = Subtract
	End Sub
	''' <summary>
	''' Reads forward from the reader's current position, remembering the most recent element name
	''' and assigning the text inside break, adddice or subtract through Val, so "12" gives 12 and
	''' "abc" gives 0; other tags are ignored and the function returns True in every case.
	''' </summary>
	Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
		Dim CurrentTag As String = ""
		Dim TagData As String
		Do While Reader.Read
			Select Case Reader.NodeType
				Case Xml.XmlNodeType.Element
					' An empty element such as <break/> produces no Text node, so the matching
					' field keeps whatever value it had before the read.
					CurrentTag = Reader.Name
				Case Xml.XmlNodeType.Text
					TagData = Reader.Value
					Select Case CurrentTag
						Case "break"
							Break = Val(TagData)
						Case "adddice"
							AddDice = Val(TagData)
						Case "subtract"
							Subtract = Val(TagData)
					End Select
				' Only the closing damagebreak tag ends the loop; if it never arrives, reading
				' continues to the end of the input and consumes any sibling elements along the
				' way.
				Case Xml.XmlNodeType.EndElement
					Select Case Reader.Name
						Case "damagebreak"
							Exit Do
					End Select
			End Select
		Loop
		Return True
	End Function
	''' <summary>
	''' Writes the integers as element text through implicit conversion to String, so the output
	''' round-trips through XMLRead.
	''' </summary>
	Public Sub XMLWrite(ByVal Writer As XmlWriter)
		Writer.WriteStartElement("damagebreak")

		Writer.WriteElementString("break", [Break])
		Writer.WriteElementString("adddice", AddDice)
		Writer.WriteElementString("subtract", Subtract)
		Writer.WriteEndElement()
	End Sub
End Class

<Serializable()> _
Partial Public Class DialogOptions_Choose
	Public Sub New()
	End Sub
	Private _FormTitle As String = ""
	Private _FormExplainer As String = ""
	Private _DoRandom As Boolean = False
	Private _MinNumber As Integer = 0
	Private _MaxNumber As Integer = 0
	Private _MinCost As Double = 0.0#
	Private _MaxCost As Double = 0.0#
	Private _SelectByNumberOrByCost As Integer = 0
	''' <summary>
	''' ListItems starts as Nothing, unlike the collections in the other option classes, so a caller
	''' must assign a Collection before anything iterates or adds to it.
	''' </summary>
	Private _ListItems As Collection = Nothing
	Private _WasCanceled As Boolean = False

	Public Property FormTitle() As String
		Get
			Return _FormTitle
		End Get
		Set(ByVal value As String)
			_FormTitle = value
		End Set
	End Property
	Public Property FormExplainer() As String
		Get
			Return _FormExplainer
		End Get
		Set(ByVal value As String)
			_FormExplainer = value
		End Set
	End Property
	Public Property DoRandom() As Boolean
		Get
			Return _DoRandom
		End Get
		Set(ByVal value As Boolean)
			_DoRandom = value
		End Set
	End Property
	Public Property MinNumber() As Integer
		Get
			Return _MinNumber
		End Get
		Set(ByVal value As Integer)
			_MinNumber = value
		End Set
	End Property
	Public Property MaxNumber() As Integer
		Get
			Return _MaxNumber
		End Get
		Set(ByVal value As Integer)
			_MaxNumber = value
		End Set
	End Property
	Public Property MinCost() As Double
		Get
			Return _MinCost
		End Get
		Set(ByVal value As Double)
			_MinCost = value
		End Set
	End Property
	Public Property MaxCost() As Double
		Get
			Return _MaxCost
		End Get
		Set(ByVal value As Double)
			_MaxCost = value
		End Set
	End Property
	Public Property SelectByNumberOrByCost() As Integer
		Get
			Return _SelectByNumberOrByCost
		End Get
		Set(ByVal value As Integer)
			_SelectByNumberOrByCost = value
		End Set
	End Property
	Public Property ListItems() As Collection
		Get
			Return _ListItems
		End Get
		Set(ByVal value As Collection)
			_ListItems = value
		End Set
	End Property
	Public Property WasCanceled() As Boolean
		Get
			Return _WasCanceled
		End Get
		Set(ByVal value As Boolean)
			_WasCanceled = value
		End Set
	End Property
End Class
<Serializable()> _
Public Class DialogOptions_Confirm
	Public Sub New()
	End Sub
	''' <summary>
	''' Each default text stands until the caller replaces it, and the "&amp;" in the check box text
	''' marks the access-key character in Windows Forms captions.
	''' </summary>
	Private _MessageText As String = "Are you sure you want to do that?"
	Private _Caption As String = "Are you sure?"
	Private _CheckBoxText As String = "&Don't show me this dialog any more."
	''' <summary>
	''' Canceled starts True, so an instance reports canceled unless something explicitly sets it to
	''' False.
	''' </summary>
	Private _Canceled As Boolean = True
	Private _CheckBoxChecked As Boolean = False

	Public Property MessageText() As String
		Get
			Return _MessageText
		End Get
		Set(ByVal value As String)
			_MessageText = value
		End Set
	End Property
	Public Property Caption() As String
		Get
			Return _Caption
		End Get
		Set(ByVal value As String)
			_Caption = value
		End Set
	End Property
	Public Property CheckBoxText() As String
		Get
			Return _CheckBoxText
		End Get
		Set(ByVal value As String)
			_CheckBoxText = value
		End Set
	End Property
	Public Property Canceled() As Boolean
		Get
			Return _Canceled
		End Get
		Set(ByVal value As Boolean)
			_Canceled = value
		End Set
	End Property
	Public Property CheckBoxChecked() As Boolean
		Get
			Return _CheckBoxChecked
		End Get
		Set(ByVal value As Boolean)
			_CheckBoxChecked = value
		End Set
	End Property
End Class
''' <summary>
''' The constructor runs Clear, so a new instance has the eight resync flags that Clear sets already
''' True, even though their field initializers say False.
''' </summary>
<Serializable()> _
Public Class DialogOptions_Resync
	Public Sub New()
		Clear()
	End Sub

	Private _Canceled As Boolean = False
	Private _SkillTypes As Boolean = False
	Private _BasicDamageList As Boolean = False
	Private _DamageBreaks As Boolean = False
	Private _Categories As Boolean = False
	Private _Groups As Boolean = False
	Private _BodyParts As Boolean = False
	Private _Symbols As Boolean = False
	Private _BonusClasses As Boolean = False
	Private _TraitRestrictCats As Boolean = False
	Private _TraitRestrictDamage As Boolean = False
	''' <summary>
	''' The upper bound 12 declares 13 elements, indexed 0 through 12.
	''' </summary>
	Private TraitTypes(12) As Boolean

	''' <summary>
	''' Resets to the starting state: not canceled, eight listed flags on, all trait-type flags off;
	''' TraitRestrictCats and TraitRestrictDamage are not touched here and keep whatever value they
	''' already hold.
	''' </summary>
	Public Sub Clear()
		Canceled = False
		SkillTypes = True
		BasicDamageList = True
		DamageBreaks = True
		Categories = True
		Groups = True
		BodyParts = True
		Symbols = True
		BonusClasses = True
		' The loop bound must match the declared array bound of 12, or some entries are skipped or
		' the loop throws.
		For RepCount As Integer = 0 To 12
			TraitTypes(RepCount) = False
		Next
	End Sub


	Public Property Canceled() As Boolean
		Get
			Return _Canceled
		End Get
		Set(ByVal value As Boolean)
			_Canceled = value
		End Set
	End Property
	Public Property SkillTypes() As Boolean
		Get
			Return _SkillTypes
		End Get
		Set(ByVal value As Boolean)
			_SkillTypes = value
		End Set
	End Property
	Public Property BasicDamageList() As Boolean
		Get
			Return _BasicDamageList
		End Get
		Set(ByVal value As Boolean)
			_BasicDamageList = value
		End Set
	End Property
	Public Property DamageBreaks() As Boolean
		Get
			Return _DamageBreaks
		End Get
		Set(ByVal value As Boolean)
			_DamageBreaks = value
		End Set
	End Property
	Public Property Categories() As Boolean
		Get
			Return _Categories
		End Get
		Set(ByVal value As Boolean)
			_Categories = value
		End Set
	End Property
	Public Property Groups() As Boolean
		Get
			Return _Groups
		End Get
		Set(ByVal value As Boolean)
			_Groups = value
		End Set
	End Property
	Public Property BodyParts() As Boolean
		Get
			Return _BodyParts
		End Get
		Set(ByVal value As Boolean)
			_BodyParts = value
		End Set
	End Property
	Public Property Symbols() As Boolean
		Get
			Return _Symbols
		End Get
		Set(ByVal value As Boolean)
			_Symbols = value
		End Set
	End Property
	Public Property BonusClasses() As Boolean
		Get
			Return _BonusClasses
		End Get
		Set(ByVal value As Boolean)
			_BonusClasses = value
		End Set
	End Property
	Public Property TraitRestrictCats() As Boolean
		Get
			Return _TraitRestrictCats
		End Get
		Set(ByVal value As Boolean)
			_TraitRestrictCats = value
		End Set
	End Property
	Public Property TraitRestrictDamage() As Boolean
		Get
			Return _TraitRestrictDamage
		End Get
		Set(ByVal value As Boolean)
			_TraitRestrictDamage = value
		End Set
	End Property
	''' <summary>
	''' Default indexer over the trait-type flags, so options(3) reads or writes element 3; any
	''' index outside 0 to 12 throws IndexOutOfRangeException.
	''' </summary>
	Default Public Property TraitType(ByVal index As Integer) As Boolean
		Get
			Return TraitTypes(index)
		End Get
		Set(ByVal value As Boolean)
			TraitTypes(index) = value
		End Set
	End Property
End Class

<Serializable()> _
Public Class DialogOptions_Select
	Public Sub New()
	End Sub

	Private _FormTitle As String = ""
	Private _FormExplainer As String = ""
	Private _MinNumber As Integer = 0
	Private _MaxNumber As Integer = 0
	Private _MinCost As Double = 0.0#
	Private _MaxCost As Double = 0.0#
	Private _MultiType As Boolean = False
	Private _ListNum As Integer = 0
	Private _DialogNumberCaption As String = "Dialog 1 of 1"
	''' <summary>
	''' The three trait collections are created per instance, so callers can add to them right away;
	''' CurrentCharacter, by contrast, starts as Nothing.
	''' </summary>
	Private _ListItems As New SortedSystemTraitCollection
	Private _WasCanceled As Boolean = False
	Private _ItemsAdded As New SortedTraitCollection
	Private _ExistingItemsAdded As New SortedTraitCollection
	Private _CurrentCharacter As GCACharacter
	Private _SelectName As String = ""
	''' <summary>
	''' Spent and unspent points and used and unused slots are stored independently; nothing here
	''' keeps them summing to any total or checks them against the Min and Max bounds.
	''' </summary>
	Private _SpentPoints As Double = 0.0#
	Private _UsedSlots As Integer = 0
	Private _UnspentPoints As Double = 0.0#
	Private _UnusedSlots As Integer = 0


	Public Property FormTitle() As String
		Get
			Return _FormTitle
		End Get
		Set(ByVal value As String)
			_FormTitle = value
		End Set
	End Property
	Public Property FormExplainer() As String
		Get
			Return _FormExplainer
		End Get
		Set(ByVal value As String)
			_FormExplainer = value
		End Set
	End Property
	Public Property MinNumber() As Integer
		Get
			Return _MinNumber
		End Get
		Set(ByVal value As Integer)
			_MinNumber = value
		End Set
	End Property
	Public Property MaxNumber() As Integer
		Get
			Return _MaxNumber
		End Get
		Set(ByVal value As Integer)
			_MaxNumber = value
		End Set
	End Property
	Public Property MinCost() As Double
		Get
			Return _MinCost
		End Get
		Set(ByVal value As Double)
			_MinCost = value
		End Set
	End Property
	Public Property MaxCost() As Double
		Get
			Return _MaxCost
		End Get
		Set(ByVal value As Double)
			_MaxCost = value
		End Set
	End Property
	Public Property MultiType() As Boolean
		Get
			Return _MultiType
		End Get
		Set(ByVal value As Boolean)
			_MultiType = value
		End Set
	End Property
	Public Property ListNum() As Integer
		Get
			Return _ListNum
		End Get
		Set(ByVal value As Integer)
			_ListNum = value
		End Set
	End Property
	Public Property DialogNumberCaption() As String
		Get
			Return _DialogNumberCaption
		End Get
		Set(ByVal value As String)
			_DialogNumberCaption = value
		End Set
	End Property
	Public Property ListItems() As SortedSystemTraitCollection
		Get
			Return _ListItems
		End Get
		Set(ByVal value As SortedSystemTraitCollection)
			_ListItems = value
		End Set
	End Property
	Public Property WasCanceled() As Boolean
		Get
			Return _WasCanceled
		End Get
		Set(ByVal value As Boolean)
			_WasCanceled = value
		End Set
	End Property
	Public Property ItemsAdded() As SortedTraitCollection
		Get
			Return _ItemsAdded
		End Get
		Set(ByVal value As SortedTraitCollection)
			_ItemsAdded = value
		End Set
	End Property
	Public Property ExistingItemsAdded() As SortedTraitCollection
		Get
			Return _ExistingItemsAdded
		End Get
		Set(ByVal value As SortedTraitCollection)
			_ExistingItemsAdded = value
		End Set
	End Property
	Public Property CurrentCharacter() As GCACharacter
		Get
			Return _CurrentCharacter
		End Get
		Set(ByVal value As GCACharacter)
			_CurrentCharacter = value
		End Set
	End Property
	Public Property SelectName() As String
		Get
			Return _SelectName
		End Get
		Set(ByVal value As String)
			_SelectName = value
		End Set
	End Property
	Public Property SpentPoints() As Double
		Get
			Return _SpentPoints
		End Get
		Set(ByVal value As Double)
			_SpentPoints = value
		End Set
	End Property
	Public Property UsedSlots() As Integer
		Get
			Return _UsedSlots
		End Get
		Set(ByVal value As Integer)
			_UsedSlots = value
		End Set
	End Property
	Public Property UnspentPoints() As Double
		Get
			Return _UnspentPoints
		End Get
		Set(ByVal value As Double)
			_UnspentPoints = value
		End Set
	End Property
	Public Property UnusedSlots() As Integer
		Get
			Return _UnusedSlots
		End Get
		Set(ByVal value As Integer)
			_UnusedSlots = value
		End Set
	End Property
End Class

<Serializable()> _
Public Class DialogOptions_StillNeeded
	Sub New()
	End Sub
	Private _FormTitle As String = ""
	Private _FormExplainer As String = ""
	Private _IncludePrefixes As Boolean = False
	''' <summary>
	''' Starts as an empty Collection; both AddItemWithNeeds overloads add to whatever this property
	''' currently holds, so replacing it with Nothing makes them throw.
	''' </summary>
	Private _AllItemsWithNeeds As New Collection()
	Private _WasCanceled As Boolean = False
	Private _CurrentCharacter As GCACharacter


	Public Property FormTitle() As String
		Get
			Return _FormTitle
		End Get
		Set(ByVal value As String)
			_FormTitle = value
		End Set
	End Property
	Public Property FormExplainer() As String
		Get
			Return _FormExplainer
		End Get
		Set(ByVal value As String)
			_FormExplainer = value
		End Set
	End Property
	Public Property IncludePrefixes() As Boolean
		Get
			Return _IncludePrefixes
		End Get
		Set(ByVal value As Boolean)
			_IncludePrefixes = value
		End Set
	End Property
	Public Property AllItemsWithNeeds() As Collection
		Get
			Return _AllItemsWithNeeds
		End Get
		Set(ByVal value As Collection)
			_AllItemsWithNeeds = value
		End Set
	End Property
	Public Property WasCanceled() As Boolean
		Get
			Return _WasCanceled
		End Get
		Set(ByVal value As Boolean)
			_WasCanceled = value
		End Set
	End Property
	Public Property CurrentCharacter() As GCACharacter
		Get
			Return _CurrentCharacter
		End Get
		Set(ByVal value As GCACharacter)
			_CurrentCharacter = value
		End Set
	End Property

	''' <summary>
	''' Returns Nothing and adds nothing for a Nothing trait; otherwise wraps the trait, appends the
	''' wrapper, and returns it so the caller can attach blocks to the same entry.
	''' </summary>
	Public Function AddItemWithNeeds(ByVal ItemWithNeeds As GCATrait) As StillNeedsItem
		If ItemWithNeeds Is Nothing Then Return Nothing
		Dim IWN As New StillNeedsItem
		IWN.ItemWithNeeds = ItemWithNeeds
		AllItemsWithNeeds.Add(IWN)
		Return IWN
	End Function
	''' <summary>
	''' Builds the entry through the one-argument overload, so a Nothing trait returns Nothing
	''' before any blocks are looked at; ORBlocks of "A", "  ", "B" leaves BlocksCount at 2 because
	''' AddBlock drops the blank one.
	''' </summary>
	Public Function AddItemWithNeeds(ByVal ItemWithNeeds As GCATrait, ByVal ORBlocks As Collection) As StillNeedsItem
		Dim IWN As StillNeedsItem = AddItemWithNeeds(ItemWithNeeds)
		If IWN Is Nothing Then Return Nothing
		If Not ORBlocks Is Nothing Then
			Dim ORBlock As String
			For Each ORBlock In ORBlocks
				IWN.AddBlock(ORBlock)
			Next
		End If
		Return IWN
	End Function
End Class
<Serializable()> _
Public Class StillNeedsItem
	Sub New()
	End Sub
	''' <summary>
	''' The placeholder trait created here is replaced by AddItemWithNeeds, so entries built through
	''' that method never keep it.
	''' </summary>
	Public ItemWithNeeds As New GCATrait
	Public ORBlocksNeeded As New Collection
	''' <summary>
	''' Blank or whitespace-only text is skipped, but nonblank text is stored untrimmed; a Nothing
	''' argument throws NullReferenceException at the Trim call.
	''' </summary>
	Public Sub AddBlock(ByVal BlockText As String)
		If BlockText.Trim <> "" Then
			ORBlocksNeeded.Add(BlockText)
		End If
	End Sub
	''' <summary>
	''' Counts only the nonblank blocks that AddBlock accepted.
	''' </summary>
	Public Function BlocksCount() As Integer
		Return ORBlocksNeeded.Count
	End Function
End Class
Public Class DialogOptions_Templates
	''' <summary>
	''' Every key saved or read by this class lives under this one section name.
	''' </summary>
	Private SectionName As String = "DialogOptions_Templates"
	Private _CurrentCharacter As GCACharacter
	Public Property CurrentCharacter() As GCACharacter
		Get
			return _CurrentCharacter
		End Get
		Set(value As GCACharacter)
			_CurrentCharacter = value
		End Set
	End Property
	Private _Name As String = ""
	Public Property Name() As String
		Get
			return _Name
		End Get
		Set(value As String)
			_Name = value
		End Set
	End Property
	Private _Category As String = "User Items"
	Public Property Category() As String
		Get
			return _Category
		End Get
		Set(value As String)
			_Category = value
		End Set
	End Property
	Private _Owns As Boolean = True
	Public Property Owns() As Boolean
		Get
			return _Owns
		End Get
		Set(value As Boolean)
			_Owns = value
		End Set
	End Property
	Private _Locks As Boolean = True
	Public Property Locks() As Boolean
		Get
			return _Locks
		End Get
		Set(value As Boolean)
			_Locks = value
		End Set
	End Property
	Private _Hides As Boolean = True
	Public Property Hides() As Boolean
		Get
			return _Hides
		End Get
		Set(value As Boolean)
			_Hides = value
		End Set
	End Property
	Private _IncludeBodyType As Boolean = True
	Public Property IncludeBodyType() As Boolean
		Get
			return _IncludeBodyType
		End Get
		Set(value As Boolean)
			_IncludeBodyType = value
		End Set
	End Property
	Private _IncludeHitTable As Boolean = True
	Public Property IncludeHitTable() As Boolean
		Get
			return _IncludeHitTable
		End Get
		Set(value As Boolean)
			_IncludeHitTable = value
		End Set
	End Property

	''' <summary>
	''' Persists six properties; Name and CurrentCharacter are not written, so ReadSettings cannot
	''' restore them.
	''' </summary>
	Public Sub SaveSettings(ByVal UserSettings As SettingsManager)
		UserSettings.StringValue(SectionName, "Category") = Category
		UserSettings.BooleanValue(SectionName, "Owns") = Owns
		UserSettings.BooleanValue(SectionName, "Locks") = Locks
		UserSettings.BooleanValue(SectionName, "Hides") = Hides
		UserSettings.BooleanValue(SectionName, "IncludeBodyType") = IncludeBodyType
		UserSettings.BooleanValue(SectionName, "IncludeHitTable") = IncludeHitTable
	End Sub
	''' <summary>
	''' Each read passes the property's current value as the third argument and stores the result
	''' back into that property, so calling this on a fresh instance works from the initializer
	''' values.
	''' </summary>
	Public Sub ReadSettings(ByVal UserSettings As SettingsManager)
		Category = UserSettings.StringValue(SectionName, "Category", Category)
		Owns = UserSettings.BooleanValue(SectionName, "Owns", Owns)
		Locks = UserSettings.BooleanValue(SectionName, "Locks", Locks)
		Hides = UserSettings.BooleanValue(SectionName, "Hides", Hides)
		IncludeBodyType = UserSettings.BooleanValue(SectionName, "IncludeBodyType", IncludeBodyType)
		IncludeHitTable = UserSettings.BooleanValue(SectionName, "IncludeHitTable", IncludeHitTable)
	End Sub
End Class

''' <summary>
''' Every edge and extent starts at -1, and the setters treat a negative value as not yet known,
''' deriving it from the other two on the same axis when they are positive.
''' </summary>
<Serializable()> _
Public Class FieldObject
	Private pTop As Integer = -1
	Private pBottom As Integer = -1
	Private pLeft As Integer = -1
	Private pRight As Integer = -1
	Private pWidth As Integer = -1
	Private pHeight As Integer = -1

	Public Property Top() As Integer
		Get
			Return pTop
		End Get
		Set(ByVal value As Integer)
			' Derivation only fills in a value that is still negative and never rewrites one
			' already set: with Height 30 and Bottom unset, Top = 10 gives Bottom 40, but setting
			' Top to 20 afterwards leaves Bottom 40 and Height 30.
			pTop = value
			If pHeight < 0 And pBottom > 0 Then
				pHeight = pBottom - pTop
			ElseIf pBottom < 0 And pHeight > 0 Then
				pBottom = pTop + pHeight
			End If
		End Set
	End Property
	Public Property Bottom() As Integer
		Get
			Return pBottom
		End Get
		Set(ByVal value As Integer)
			pBottom = value
			' The checks compare against zero, so a Top of exactly 0 meets neither condition and
			' setting Bottom then derives nothing; with Top unset and Height 20, Bottom = 100
			' gives Top 80.
			If pHeight < 0 And pTop > 0 Then
				pHeight = pBottom - pTop
			ElseIf pTop < 0 And pHeight > 0 Then
				pTop = pBottom - pHeight
			End If
		End Set
	End Property
	Public Property Left() As Integer
		Get
			Return pLeft
		End Get
		Set(ByVal value As Integer)
			pLeft = value
			' Same pattern horizontally: with Width 50 and Right unset, Left = 5 gives Right 55.
			If pWidth < 0 And pRight > 0 Then
				pWidth = pRight - pLeft
			ElseIf pRight < 0 And pWidth > 0 Then
				pRight = pLeft + pWidth
			End If
		End Set
	End Property
	Public Property Right() As Integer
		Get
			Return pRight
		End Get
		Set(ByVal value As Integer)
			pRight = value
			' With Left unset and Width 40, Right = 90 gives Left 50; with Left positive and Width
			' unset, Width becomes Right minus Left.
			If pWidth < 0 And pLeft > 0 Then
				pWidth = pRight - pLeft
			ElseIf pLeft < 0 And pWidth > 0 Then
				pLeft = pRight - pWidth
			End If
		End Set
	End Property
	Public Property Width() As Integer
		Get
			Return pWidth
		End Get
		Set(ByVal value As Integer)
			pWidth = value
			' Width fills in whichever horizontal edge is missing, as long as the other edge is
			' positive.
			If pRight < 0 And pLeft > 0 Then
				pRight = pLeft + pWidth
			ElseIf pLeft < 0 And pRight > 0 Then
				pLeft = pRight - pWidth
			End If
		End Set
	End Property
	Public Property Height() As Integer
		Get
			Return pHeight
		End Get
		Set(ByVal value As Integer)
			pHeight = value
			' With Top 10 and Bottom unset, Height = 30 gives Bottom 40; with Top unset and Bottom
			' 100, Top becomes 100 minus the height.
			If pBottom < 0 And pTop > 0 Then
				pBottom = pTop + pHeight
			ElseIf pTop < 0 And pBottom > 0 Then
				pTop = pBottom - pHeight
			End If
		End Set
	End Property

	''' <summary>
	''' The setter moves the origin and always recomputes Right and Bottom from the current size:
	''' Point (10, 20) with Width 100 and Height 40 gives Right 110 and Bottom 60; with the size
	''' still -1 the edges come out one less than the origin.
	''' </summary>
	Public Property Point() As Point
		Get
			Dim Result As New Point(pLeft, pTop)
			Return Result
		End Get
		Set(ByVal value As Point)
			pLeft = value.X
			pTop = value.Y
			pRight = pLeft + pWidth
			pBottom = pTop + pHeight
		End Set
	End Property
	''' <summary>
	''' The setter always recomputes Right and Bottom from the current Left and Top: Size (100, 40)
	''' at Left 10 and Top 20 gives Right 110 and Bottom 60.
	''' </summary>
	Public Property Size() As Size
		Get
			Dim Result As New Size(pWidth, pHeight)
			Return Result
		End Get
		Set(ByVal value As Size)
			pWidth = value.Width
			pHeight = value.Height
			pRight = pLeft + pWidth
			pBottom = pTop + pHeight
		End Set
	End Property
	''' <summary>
	''' A new object's type defaults to FOType.Decrement until it is set.
	''' </summary>
	Private _ObjectType As FOType = FOType.Decrement
	Public Property ObjectType() As FOType
		Get
			Return _ObjectType
		End Get
		Set(ByVal value As FOType)
			_ObjectType = value
		End Set
	End Property
	Private _Highlighted As Boolean = False
	Public Property Highlighted() As Boolean
		Get
			Return _Highlighted
		End Get
		Set(ByVal value As Boolean)
			_Highlighted = value
		End Set
	End Property
End Class
