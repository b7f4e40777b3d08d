' Represents one character trait: its identity, names, point and level figures, tags, children and
' bonus links. Setting IDKey, Name or NameExt also updates the derived CollectionKey or lowercase
' name. The display properties build their text from Name, NameExt, the "tl" tag, mod captions and
' the level-name tags. TagItem is the central reader: built-in names come from properties, keys
' the owner marks as mode tags come from Modes, and anything else comes from the Tags dictionary,
' where keys ending in $ or # are solved as formulas. Writes go through TagItemSet.
Imports System.Reflection
Imports System.Windows.Forms

<Serializable, DefaultMember("ChildKeyList")> Partial Public Class GCATrait
	Implements ITaggedObject, ICollectibleObject, IModifiableObject

	'General Traits
	Private MyOwner As GCACharacter
	''' <summary>
	''' Each entry is read as a Variable when TagItem("vars") formats the list, so anything else
	''' stored here breaks that loop.
	''' </summary>
	Public Vars As Collection ' (Of Variable)
	Public Modes As ModeManager

	Public Children As SortedTraitCollection
	Private Tags As Dictionary(Of String, String)
	Private DRNotes As Collection
	Private BonusListCollection As StringCollection
	Private ConditionalListCollection As StringCollection
	Public SymbolNames As Collection
	Public GroupsIBelongTo As Collection
	Public HasMiniModes As Boolean
	'affectedBy data
	Public Affects As SortedTraitCollection
	Public AffectsBonuses As BonusCollection
	Public AffectsConditionals As BonusCollection

	Public AffectedByBonuses As BonusCollection
	Public AffectedByConditionals As BonusCollection
	Public AffectedByChar As Boolean
	Private HasTargetTagBonuses As Dictionary(Of String, Integer)
	Friend HistoricalSelectOptions As Collection

	Private pName As String
	Private pNameExt As String
	Private plCaseName As String
	Private plCaseNameExt As String
	Private pIDKey As Long
	Private pCollectionKey As String

	Public Property IDKey() As Long Implements ICollectibleObject.IDKey, IModifiableObject.IDKey
		Get
			Return pIDKey
		End Get
		Set(ByVal value As Long)
			pIDKey = value
			' CollectionKey is only recomputed here, so it always mirrors the last IDKey; for
			' example, IDKey 42 gives "k42". Before IDKey is ever set, CollectionKey is Nothing.
			pCollectionKey = "k" & CStr(pIDKey)
		End Set
	End Property

	Public ReadOnly Property CollectionKey() As String Implements IModifiableObject.CollectionKey
		Get
			'return the id value
			Return pCollectionKey
		End Get
	End Property

	Public Property Name() As String
		Get
			Return pName
		End Get
		Set(ByVal value As String)
			pName = value
			' The lowercase copy is refreshed on every set so LCaseName needs no conversion when
			' read; value must not be Nothing, because ToLower is called on it.
			plCaseName = pName.ToLower
		End Set
	End Property

	Public Property NameExt() As String
		Get
			NameExt = pNameExt
		End Get
		Set(ByVal value As String)
			pNameExt = value
			' Same pairing as Name: LCaseNameExt is only updated here, and a Nothing value cannot
			' be lowercased.
			plCaseNameExt = pNameExt.ToLower
		End Set
	End Property

	Public ReadOnly Property LCaseName() As String
		Get
			'return the lcase name
			LCaseName = plCaseName
		End Get
	End Property

	Public ReadOnly Property LCaseNameExt() As String
		Get
			'return the lcase name
			LCaseNameExt = plCaseNameExt
		End Get
	End Property

	Public Property Dirty() As Boolean
	Public Property Touched() As Boolean
	Private Changed As Boolean

	Public Property ItemType() As TraitTypes

	Public Property IsAdding() As Boolean
	Public Property IsEditing() As Boolean
	Public Property IsAborting() As Boolean
	Public Property IsSelecting() As Boolean

	Public Property IsChanged() As Boolean
	Public Property IsPointsOver() As Boolean

	''' <summary>
	''' An alias for ItemType; both read and write the same auto-property, so either name can be
	''' used.
	''' </summary>
	Public Property TraitType() As TraitTypes
		Get
			'get the listtype
			TraitType = ItemType
		End Get
		Set(ByVal value As TraitTypes)
			'set the new listtype
			ItemType = value
		End Set
	End Property

	Public Property Mods() As MultiSortedModCollection Implements IModifiableObject.Mods

	Public Property ParentKey() As String

	''' <summary>
	''' This is the class's default member. The getter returns the children's CollectionKeys joined
	''' by ", ". The setter hands the whole string to AddChild unchanged.
	''' </summary>
	Public Property ChildKeyList(Optional ByVal ForceByOrderBy As Boolean = False) As String

		Get
			'return the id values of the children separated by commas
			Dim ChildK As String
			Dim C As Integer
			Dim T As GCATrait

			' With no children the result is "" and no sort is triggered.
			If Children.Count = 0 Then Return ""

			' Order is chosen in this sequence: a forced OrderItems sort, then the configured
			' default order when ChildrenSortOrder is nonzero, otherwise the collection's direct
			' item order.
			If ForceByOrderBy Then
				Children.OrderItems()
				ChildK = ""
				For C = 1 To Children.Count
					T = Children.OrderedItem(C)
					' The first key goes in without a separator; for example, children k3 and k7
					' give "k3, k7".
					If ChildK = "" Then
						ChildK = T.CollectionKey
					Else
						ChildK &= ", " & T.CollectionKey
					End If
				Next
			ElseIf EngineConfig.ChildrenSortOrder <> 0 Then
				OrderChildrenByDefault()
				ChildK = ""
				For C = 1 To Children.Count
					T = Children.OrderedItem(C)
					If ChildK = "" Then
						ChildK = T.CollectionKey
					Else
						ChildK &= ", " & T.CollectionKey
					End If
				Next
			Else
				ChildK = ""
				For C = 1 To Children.Count
					T = Children.DirectItem(C)
					If ChildK = "" Then
						ChildK = T.CollectionKey
					Else
						ChildK &= ", " & T.CollectionKey
					End If
				Next
			End If

			Return ChildK

		End Get
		Set(ByVal value As String)
			'add the trait for each key in the list
			AddChild(value)
		End Set
	End Property

	Public Property BasePoints() As Double
	Public Property Points() As Double

	Public Property BaseLevel() As Integer

	Public Property Level() As Integer

	Public Property SkillType() As String
	Public Property Score() As Double
	Public Property MultPoints() As Double
	Public Property DefPoints() As Double
	Public Property BonusPoints() As Double
	Public Property SysPoints() As Double
	Public Property ExtraPoints() As Double
	Public Property AppPoints() As Double 'temporary total for purposes of other modification calculations
	Public Property BaseAppPoints() As Double 'the original points spent
	Public Property PreModsPoints() As Double
	Public Property NeedsCheck() As Boolean
	Public Property TabooFailed() As Boolean
	Public Property Maneuver() As Integer
	Public Property Description() As String
	Public Property Notes() As String
		Get
			' User notes live in the "usernotes" tag rather than a field, so tag writes and this
			' property share one value.
			Return Me.TagItem("usernotes")
		End Get
		Set(ByVal value As String)
			Me.TagItem("usernotes") = value
		End Set
	End Property
	Public Function GetDescription(Optional ByVal AsPlainText As Boolean = True) As String
		' Descriptions may hold RTF; by default the caller gets the text after RTFtoPlainText.
		If AsPlainText Then Return modHelperFunctions.RTFtoPlainText(Description)
		Return Description
	End Function
	Public Function GetNotes(Optional ByVal AsPlainText As Boolean = True) As String
		If AsPlainText Then Return modHelperFunctions.RTFtoPlainText(Me.TagItem("usernotes"))
		Return Me.TagItem("usernotes")
	End Function
	Public Property Adds() As String
	Public Property Creates() As String
	Public Property Owner() As GCACharacter
		Get
			Return MyOwner
		End Get
		Set(ByVal value As GCACharacter)
			MyOwner = value
		End Set
	End Property

	Public ReadOnly Property OwnerObject() As Object Implements IModifiableObject.OwnerObject
		'return the Engine owner object
		Get
			Return Me.MyOwner
		End Get
	End Property
	Public ReadOnly Property FullName() As String
		Get
			Dim T As String
			Dim X As String
			X = ""
			' For example, Name "Guns" with NameExt "Pistol" gives "Guns (Pistol)"; an empty
			' NameExt adds nothing.
			If NameExt <> "" Then X = " (" & NameExt & ")"
			T = Name & X

			Return T
		End Get
	End Property
	Public ReadOnly Property FullNameTL() As String Implements IModifiableObject.FullNameTL
		Get
			Dim T As String
			Dim L As String
			T = Name
			L = Me.TagItem("tl")
			' The TL goes before the extension; for example, a tl tag of "8" gives "Guns/TL8
			' (Pistol)".
			If L <> "" Then T &= "/TL" & L
			If NameExt <> "" Then T &= " (" & NameExt & ")"

			Return T
		End Get
	End Property
	Public ReadOnly Property FullNamePrefixed() As String
		Get
			' The list prefix from ReturnListPrefix for ItemType is joined to the name with a
			' colon.
			Return ReturnListPrefix(ItemType) & ":" & FullName
		End Get
	End Property
	Public ReadOnly Property FullNameTLPrefixed() As String
		Get
			Return ReturnListPrefix(ItemType) & ":" & FullNameTL
		End Get
	End Property

	Public ReadOnly Property FullNameTLExpanded() As String
		Get
			Dim T As String
			' Appends the mod captions without values, wrapped in parentheses.
			T = FullNameTL & ExpandedModCaptions(False, True)
			FullNameTLExpanded = T
		End Get
	End Property
	Public ReadOnly Property GCAListingName() As String
		Get
			Dim S As String
			S = DisplayName
			Select Case Me.ItemType
				Case TraitTypes.Skills, TraitTypes.Spells
					Dim T As String
					' "type" resolves through TagItem to the SkillType property, so skills and
					' spells show, for example, "Name, type".
					T = Me.TagItem("type")
					If T <> "" Then
						S &= ", " & T
					End If
				Case Else
					'do nothing
			End Select
			Return S
		End Get
	End Property

	Public ReadOnly Property DisplayName() As String
		Get
			Dim S As String = ""

			' A displaynameformula tag (also reachable as "reskin") replaces the base display name
			' with the result of TextFunctionSolver, evaluated against this trait.
			S = Me.TagItem("displaynameformula")
			If S <> "" Then
				Return TextFunctionSolver(S, Me)
			Else
				Return BaseDisplayName()

			End If
		End Get
	End Property
	Public ReadOnly Property DisplayScore() As String
		Get
			Dim S As String = ""
			S = Me.TagItem("displayscoreformula")
			If S <> "" Then
				Return TextFunctionSolver(S, Me)
			Else
				Return BaseDisplayScore()
			End If
		End Get
	End Property

	Public ReadOnly Property Caption() As String
		Get
			Dim S As String
			Dim LN As String
			S = Me.TagItem("shortname")
			' A shortname tag wins over FullName; the level caption, when not empty, follows after
			' ", ".
			If S = "" Then S = Me.FullName
			LN = LevelCaption()
			If LN <> "" Then
				S = S & ", " & LN
			End If
			Return S
		End Get
	End Property

	Public ReadOnly Property LevelName() As String 'same as caption for everything but ads
		Get
			Dim LN As String
			Dim Lstr As String
			Dim N As Integer
			Dim P As Integer
			Dim LNames() As String
			Dim LCount As Integer
			Dim LT As String
			Dim BPT As String
			LN = ""
			Lstr = ""
			LNames = Nothing
			LCount = 0
			LT = ""
			BPT = "" 'base points before modifiers
			Dim PSolve As New Parser

			' The levelnames tag may start with a bracketed entry, which becomes the name used for
			' levels of 0 or below. The remaining comma-separated names cover levels 1 and up.
			Lstr = Trim(Me.TagItem("levelnames"))

			If Lstr <> "" Then
				' This default is kept when no bracketed entry is given and the level is 0 or
				' below.
				LT = "none"
				If Left(Lstr, 1) = "[" Then
					P = InStr(1, Lstr, ",")
					If P > 0 Then
						LT = Trim(Left(Lstr, P - 1))
						Lstr = Trim(Mid(Lstr, P + 1))
					Else
						LT = Lstr
						Lstr = ""
					End If
					RemoveBrackets(LT)
					RemoveQuotes(LT)
				End If

				ReDim LNames(0)
				LNames = ParseArray(Lstr, ",", ParserMatch.QuotesParens)
				' The names are read from index 1 up to UBound, so index 0 is not used.
				LCount = UBound(LNames)
				For P = 1 To LCount
					RemoveQuotes(LNames(P))

				Next


				' "level" resolves to Level.ToString, so CInt always receives an integer string.
				N = CInt(TagItem("level"))
				If N <= 0 Then
					LN = LT
				Else
					If N > LCount Then
						' Levels beyond the list reuse the last name plus the excess; for example,
						' names "A, B" at level 4 give "B+2".
						LN = LNames(LCount) & "+" & CStr(N - LCount)
					Else
						LN = LNames(N)
					End If
				End If

			Else

				' Without levelnames, skills and spells always show the plain number. Other traits
				' show it only when the cost tag contains "/" or Level is 0; otherwise they show
				' nothing.
				N = CInt(TagItem("level"))
				Select Case Me.ItemType
					Case TraitTypes.Skills, TraitTypes.Spells
						LN = N.ToString
					Case Else
						BPT = Me.TagItem("cost")
						If InStr(1, BPT, "/") > 0 OrElse Me.Level = 0 Then
							If Me.ItemType = TraitTypes.Ads OrElse Me.ItemType = TraitTypes.Perks Then
								LN = "" & CStr(N)
							Else
								LN = "" & CStr(N)
							End If
						Else 'don't include "" if this trait has no levels.
						End If
				End Select
			End If
			Return LN
		End Get
	End Property
	Public ReadOnly Property LevelCaption() As String 'same as caption for everything but ads
		Get
			Dim LN As String
			Dim Lstr As String
			Dim N As Integer
			Dim P As Integer
			Dim LNames() As String
			Dim LCount As Integer
			Dim LT As String
			Dim BPT As String
			LN = ""
			Lstr = ""
			LNames = Nothing
			LCount = 0
			LT = ""
			BPT = "" 'base points before modifiers
			Dim PSolve As New Parser

			' This works like LevelName but reads shortlevelnames, and it strips brackets and
			' quotes with Parser field 2 instead of the helper routines. When the tag is empty, it
			' falls back to LevelName.
			Lstr = Trim(TagItem("shortlevelnames"))

			If Lstr <> "" Then
				LT = "none"
				If Left(Lstr, 1) = "[" Then
					P = InStr(1, Lstr, ",")
					If P > 0 Then
						LT = Trim(Left(Lstr, P - 1))
						Lstr = Trim(Mid(Lstr, P + 1))
					Else
						LT = Lstr
						Lstr = ""
					End If
					PSolve.ParseWithMatching(LT, "[]", ParserMatch.QuotesParens)
					LT = Trim(PSolve.Field(2))
					' Quotes are stripped only when the text starts with a quote; unquoted text is
					' kept as it is.
					If Left(LT, 1) = """" Then
						PSolve.ParseWithMatching(LT, """", ParserMatch.Parens)
						LT = Trim(PSolve.Field(2))
					End If
				End If

				ReDim LNames(0)
				LNames = ParseArray(Lstr, ",", ParserMatch.QuotesParens)
				LCount = UBound(LNames)
				For P = 1 To LCount
					If Left(LNames(P), 1) = """" Then
						PSolve.ParseWithMatching(LNames(P), """", ParserMatch.Parens)
						LNames(P) = Trim(PSolve.Field(2))
					End If
				Next

				N = CInt(TagItem("level"))

				If N <= 0 Then
					LN = LT
				Else
					If N > LCount Then
						LN = LNames(LCount) & "+" & CStr(N - LCount)
					Else
						LN = LNames(N)
					End If
				End If
			Else
				LN = Me.LevelName
			End If

			Return LN
		End Get
	End Property
	Public ReadOnly Property RelativeLevel() As String
		Get
			Select Case Me.ItemType
				Case TraitTypes.Skills, TraitTypes.Spells
					' A relative level is produced only for skills and spells whose sd tag is
					' exactly "0"; it is stepoff followed by step.
					If TagItem("sd") = "0" Then
						Return TagItem("stepoff") & TagItem("step")
					Else
						Return ""
					End If
				Case Else
					Return ""
			End Select
		End Get
	End Property
	Public ReadOnly Property ExpandedModCaptions(Optional ByVal IncludeValues As Boolean = False, Optional ByVal InParens As Boolean = True) As String
		Get
			ExpandedModCaptions = ""
			Dim M As Integer
			' With no mods the result is "", even when InParens is set, so no empty "( )" appears.
			If Mods Is Nothing OrElse Mods.Count = 0 Then Exit Property
			'for each mod
			'add the mod name
			'for each modvariable for the selected mod
			'add modvariable comma
			'remove last comma
			'add paren
			If InParens Then ExpandedModCaptions &= " ("
			' Mods are joined by "; "; with InParens, two mods give " (A; B)", including the
			' leading space.
			For M = 1 To Mods.Count
				If M = 1 Then
					ExpandedModCaptions &= Mods(M).CaptionExpanded(IncludeValues)
				Else
					ExpandedModCaptions &= "; " & Mods(M).CaptionExpanded(IncludeValues)
				End If
			Next
			If InParens Then ExpandedModCaptions &= ")"

		End Get
	End Property
	Public Overrides Function ToString() As String
		' Lists and debug views that call ToString therefore show the TL form of the name.
		Return Me.FullNameTL
	End Function
	Public ReadOnly Property ToParryString() As String
		Get
			Dim T As String = FullNameTL
			' For example, a FullNameTL of "Broadsword", Level 12 and a parrylevel tag of "9" give
			' "Broadsword-12 [Parry-9]".
			T &= "-" & CStr(Level)
			T &= " [Parry-" & TagItem("parrylevel") & "]"
			Return T
		End Get
	End Property
	Public ReadOnly Property ToBlockString() As String
		Get
			Dim T As String = FullNameTL
			T &= "-" & CStr(Level)
			T &= " [Block-" & TagItem("blocklevel") & "]"
			Return T
		End Get
	End Property
	''' <summary>
	''' Built-in names are answered from properties and shadow any stored tag with the same
	''' name. The setter (TagItemSet) writes built-in names to their properties and the rest
	''' into Tags or the modes.
	''' </summary>
	Public Property TagItem(ByVal Tag As String) As String Implements ITaggedObject.TagItem, IModifiableObject.TagItem

		Get
			'Return the value of the taglist
			' Resolve any tags that are functions
			Dim N As Integer
			Dim S As String
			Dim Key As String
			Dim SearchString As String
			Dim VR As Variable
			' Lookups are case-insensitive for the built-in names; stored tags are found only if
			' their dictionary key is lowercase.
			Key = Tag.ToLower
			S = ""
			Select Case Key
				Case "itemlist"
					N = CInt(Me.ItemType)
					TagItem = N.ToString
				Case "itemtype"
					TagItem = modHelperFunctions.ReturnListName(CInt(Me.ItemType))
				Case "traittype" 'item name in GURPs terms
					TagItem = modHelperFunctions.ReturnListNameNew(CInt(Me.ItemType))
				Case "traittypelong" 'item name in GURPs terms
					TagItem = modHelperFunctions.ReturnLongListName(CInt(Me.ItemType))
				Case "name"
					TagItem = Me.Name
				Case "displayname"
					TagItem = Me.DisplayName
				Case "basedisplayname"
					TagItem = Me.BaseDisplayName
				Case "fullname"
					TagItem = Me.FullName
				Case "fullnametl"
					TagItem = Me.FullNameTL
				Case "nameext"
					TagItem = Me.NameExt
				Case "levelname"
					TagItem = Me.LevelName
				Case "levelcaption"
					TagItem = Me.LevelCaption
				Case "caption"
					TagItem = Me.Caption
				Case "displayscore"
					TagItem = Me.DisplayScore
				Case "basedisplayscore"
					TagItem = Me.BaseDisplayScore
				Case "parentkey"
					TagItem = Me.ParentKey
				Case "childkeylist"
					TagItem = Me.ChildKeyList
				Case "basepoints"
					TagItem = Me.BasePoints.ToString
				Case "points"
					TagItem = Me.Points.ToString
				Case "baselevel"
					TagItem = Me.BaseLevel.ToString
				Case "level"
					TagItem = Me.Level.ToString
				Case "type"
					TagItem = Me.SkillType
				Case "score"
					TagItem = Me.Score.ToString
				Case "multpoints"
					TagItem = Me.MultPoints.ToString
				Case "defpoints"
					TagItem = Me.DefPoints.ToString
				Case "bonuspoints"
					TagItem = Me.BonusPoints.ToString
				Case "syspoints"
					TagItem = Me.SysPoints.ToString
				Case "extrapoints"
					TagItem = Me.ExtraPoints.ToString
				Case "apppoints"
					TagItem = Me.AppPoints.ToString
				Case "baseapppoints"
					TagItem = Me.BaseAppPoints.ToString
				Case "premodspoints"
					TagItem = Me.PreModsPoints.ToString
				Case "needscheck"
					TagItem = Val(Me.NeedsCheck).ToString
				Case "taboofailed"
					TagItem = Val(Me.TabooFailed).ToString
				Case "adds"
					TagItem = Me.Adds
				Case "creates"
					TagItem = Me.Creates
				Case "description"
					TagItem = Me.Description
				Case "bonuslist"
					S = ""
					' Bonus and conditional entries are joined by ", " in collection order; an
					' empty collection gives "".
					If BonusListCollection.Count > 0 Then
						S = BonusListCollection.Item(1)
						For N = 2 To BonusListCollection.Count
							S &= ", " & BonusListCollection.Item(N)
						Next N
					End If
					TagItem = S
				Case "conditionallist"
					S = ""
					If ConditionalListCollection.Count > 0 Then
						S = ConditionalListCollection.Item(1)
						For N = 2 To ConditionalListCollection.Count
							S &= ", " & ConditionalListCollection.Item(N)
						Next N
					End If
					TagItem = S
				Case "vars"
					S = ""
					' Each variable is shown as name=value, and the pairs are separated by ", ".
					If Vars.Count > 0 Then
						For Each VR In Vars
							If S = "" Then
								S = VR.Name & "=" & VR.Value
							Else
								S &= ", " & VR.Name & "=" & VR.Value
							End If
						Next
					End If
					TagItem = S

				Case "appliedsymbols"
					S = AppliedSymbols()
					TagItem = S

				Case "drnotes"
					SearchString = CreateTagTextFromDRNotes()
					TagItem = SearchString

				Case Else 'check for special names (Dymanally created)
					'add names we know to retrieve automatically here
					Select Case Key
						Case "hilite"
							Key = "highlight"
						Case "hiliteme"
							Key = "highlightme"
						Case "usescount"
							TagItem = Me.Modes.AllModesGetTag("uses_sections")
							Exit Property
						Case "reskin"
							Key = "displaynameformula"
						Case Else
					End Select

					' Keys the owner registers as mode tags are always read across all modes and
					' never from Tags. A trait without an owner skips this step.
					If Me.MyOwner IsNot Nothing AndAlso Me.MyOwner.ModeTags.Contains(Key) Then
						S = Me.Modes.AllModesGetTag(Key)
						TagItem = S
						Exit Property
					End If

					If Tags.ContainsKey(Key) Then
						S = Tags.Item(Key)
						' The key's suffix decides how the value is evaluated: "$" runs
						' TextFunctionSolver, and "#" solves it numerically and then shortens it
						' with OutNumberShorter. A missing key gives "".
						If Key.EndsWith("$") Then
							S = TextFunctionSolver(S, Me)
						ElseIf Key.EndsWith("#") Then
							S = OutNumberShorter(Solver(S, Me))
						End If
						TagItem = S
					Else
						TagItem = ""
					End If

			End Select

		End Get
		Set(ByVal value As String)
			' Writes are not stored here: TagItemSet decides where each tag goes.
			TagItemSet(Tag) = value
		End Set

	End Property

End Class
