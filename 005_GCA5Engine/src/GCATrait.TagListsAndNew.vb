Option Strict On
Option Explicit On

Imports System.Text
Imports System.Collections.Specialized

Partial Public Class GCATrait
	Implements ITaggedObject, ICollectibleObject, IModifiableObject

	''' <summary>
	''' Output starts with a comma before the first tag. Tags whose keys start with "char" are left
	''' out, as are the listed system and calculated tags (matched exactly in lower case), so a
	''' library item carries no per-character state.
	''' </summary>
	Public Function TagListForSavingAsSystemItem(Optional ByVal IncludeNameAsTag As Boolean = False) As String
		'***************************************************************
		'Purpose: Provides the tags to make up the system datafile for this item.
		'Inputs:  IncludeNameAsTag - whether the name tags should be included.
		'Outputs: Returns the tags to make up the system datafile for this item.
		'
		'***************************************************************
		' Create a StringBuilder, set initial capacity to 512 characters
		Dim ReturnValue As New StringBuilder(512)
		'set the name (first tag)
		If IncludeNameAsTag = True Then
			ReturnValue.Append(",name(" & Me.Name & ")")
			If Not String.IsNullOrWhiteSpace(Me.NameExt) Then ReturnValue.Append(",nameext(" & Me.NameExt & ")")
		End If
		If Not String.IsNullOrWhiteSpace(SkillType) Then ReturnValue.Append(",type(" & SkillType & ")")

		If Not String.IsNullOrWhiteSpace(Me.Description) Then ReturnValue.Append(",description(" & Me.Description & ")")

		'add each item
		For Each ThisEntry In Me.Tags
			'deal with system tags
			If ThisEntry.Key.ToLower.StartsWith("char") Then
			ElseIf ThisEntry.Key.ToLower = "syslevels" Then
			ElseIf ThisEntry.Key.ToLower = "ocount" Then
			ElseIf ThisEntry.Key.ToLower = "deffrom" Then
			ElseIf ThisEntry.Key.ToLower = "deffromid" Then
			ElseIf ThisEntry.Key.ToLower = "deflevel" Then
			ElseIf ThisEntry.Key.ToLower = "sd" Then
			ElseIf ThisEntry.Key.ToLower = "pointmult" Then
			ElseIf ThisEntry.Key.ToLower = "levelmult" Then
			ElseIf ThisEntry.Key.ToLower = "extralevels" Then
				'don't save calculated values - recalculate them on load
			ElseIf ThisEntry.Key.ToLower = "step" Then
			ElseIf ThisEntry.Key.ToLower = "stepoff" Then
			ElseIf ThisEntry.Key.ToLower = "syspoints" Then
			ElseIf ThisEntry.Key.ToLower = "precountcost" Then
			ElseIf ThisEntry.Key.ToLower = "precountweight" Then
			ElseIf ThisEntry.Key.ToLower = "premodscost" Then
			ElseIf ThisEntry.Key.ToLower = "preformulacost" Then
			ElseIf ThisEntry.Key.ToLower = "preformulaweight" Then
			ElseIf ThisEntry.Key.ToLower = "postformulacost" Then
			ElseIf ThisEntry.Key.ToLower = "postformulaweight" Then
			ElseIf ThisEntry.Key.ToLower = "prechildrencost" Then
			ElseIf ThisEntry.Key.ToLower = "prechildrenweight" Then
			Else
				'append the key, data pair (as key(value)) to the list
				ReturnValue.Append("," & ThisEntry.Key & "(" & ThisEntry.Value & ")")
			End If
		Next

		'output whatever variables this item may have
		If Me.Vars.Count > 0 Then
			' Vars are written as "name=value" pairs joined by ", ", the form VarBuilder splits on
			' commas and then on "=".
			Dim OutString As String = ""
			For Each Var As Variable In Me.Vars
				If OutString = "" Then
					OutString = Var.Name & "=" & Var.Value
				Else
					OutString = OutString & ", " & Var.Name & "=" & Var.Value
				End If
			Next
			ReturnValue.Append(",vars(" & OutString & ")")
		End If

		'output whatever the 'mode specific' tags for this item/enabled modes may be
		If Not (MyOwner Is Nothing) Then
			For Each ThisTag In MyOwner.ModeTags
				Dim sTag As String = CStr(ThisTag)
				' Mode tags starting with "char" are left out as well, matching the tag filter
				' above.
				If sTag.ToLower.StartsWith("char") Then
				Else
					Dim TagValue As String = Modes.AllModesGetTag(sTag)
					If TagValue <> "" Then ReturnValue.Append("," & sTag & "(" & TagValue & ")")
				End If
			Next
		End If

		'return the results
		Return ReturnValue.ToString
	End Function

	''' <summary>
	''' Unlike the system-item version, this always writes the name and writes every tag unfiltered,
	''' including "char" tags.
	''' </summary>
	Public ReadOnly Property TagListForSaving() As String
		Get
			'***************************************************************
			'Purpose: Provides the tags to make up the datafile for this item.
			'Inputs:  None
			'Outputs: Returns the tags to make up the datafile for this item.
			'
			'***************************************************************
			' Create a StringBuilder, set initial capacity to 512 characters
			Dim ReturnValue As New StringBuilder(512)

			'output name tags
			ReturnValue.Append(",name(" & Me.Name & ")")
			If Not String.IsNullOrWhiteSpace(Me.NameExt) Then ReturnValue.Append(",nameext(" & Me.NameExt & ")")

			'output type tag
			If Not String.IsNullOrWhiteSpace(Me.SkillType) Then ReturnValue.Append(",type(" & Me.SkillType & ")")

			'output points tags
			If BasePoints <> 0 Then ReturnValue.Append(",basepoints(" & OutNumberShorter(BasePoints) & ")")
			' Point and level values are written only when non-zero, so a reader must treat a
			' missing tag as 0.
			If Points <> 0 Then ReturnValue.Append(",points(" & OutNumberShorter(Points) & ")")
			'might be something from the formula or tags, save the base level also
			If BaseLevel <> 0 Then ReturnValue.Append(",baselevel(" & CStr(BaseLevel) & ")")
			If Level <> 0 Then ReturnValue.Append(",level(" & CStr(Level) & ")")
			'only worth saving base and point stuff if non-zero - the dictionary already covers everything else.
			If Score <> 0 Then ReturnValue.Append(",score(" & OutNumberShorter(Score) & ")")
			If MultPoints <> 0 Then ReturnValue.Append(",multpoints(" & OutNumberShorter(MultPoints) & ")")
			If DefPoints <> 0 Then ReturnValue.Append(",defpoints(" & OutNumberShorter(DefPoints) & ")")
			If BonusPoints <> 0 Then ReturnValue.Append(",bonuspoints(" & OutNumberShorter(BonusPoints) & ")")
			If SysPoints <> 0 Then ReturnValue.Append(",syspoints(" & OutNumberShorter(SysPoints) & ")")
			If ExtraPoints <> 0 Then ReturnValue.Append(",extrapoints(" & OutNumberShorter(ExtraPoints) & ")")
			If AppPoints <> 0 Then ReturnValue.Append(",apppoints(" & OutNumberShorter(AppPoints) & ")")
			If BaseAppPoints <> 0 Then ReturnValue.Append(",baseapppoints(" & OutNumberShorter(BaseAppPoints) & ")")
			If PreModsPoints <> 0 Then ReturnValue.Append(",premodspoints(" & OutNumberShorter(PreModsPoints) & ")")

			'processing flags
			If NeedsCheck Then
				' -1 is the integer value of True in Visual Basic, so converting it back with
				' CBool gives True.
				ReturnValue.Append(",needscheck(-1)")
			Else
				ReturnValue.Append(",needscheck(0)")
			End If
			If TabooFailed Then
				ReturnValue.Append(",taboofailed(-1)")
			Else
				ReturnValue.Append(",taboofailed(0)")
			End If

			'output the description
			If Not String.IsNullOrWhiteSpace(Me.Description) Then ReturnValue.Append(",description(" & Me.Description & ")")

			For Each ThisEntry In Me.Tags
				'add each tag: append the key, data pair (as key(value)) to the list
				ReturnValue.Append("," & ThisEntry.Key & "(" & ThisEntry.Value & ")")
			Next

			'output whatever variables this item may have
			If Me.Vars.Count > 0 Then
				Dim OutString As String = ""
				For Each Var As Variable In Me.Vars
					If OutString = "" Then
						OutString = Var.Name & "=" & Var.Value
					Else
						OutString = OutString & ", " & Var.Name & "=" & Var.Value
					End If
				Next
				ReturnValue.Append(",vars(" & OutString & ")")
			End If

			'output whatever the 'mode specific' tags for this item/enabled modes may be
			If Not (MyOwner Is Nothing) Then
				For Each ThisTag In MyOwner.ModeTags
					Dim sTag As String = CStr(ThisTag)
					Dim TagValue As String = Modes.AllModesGetTag(sTag)
					If TagValue <> "" Then ReturnValue.Append("," & sTag & "(" & TagValue & ")")
				Next
			End If

			'return the result
			Return ReturnValue.ToString
		End Get
	End Property

	Public Sub NewTagDictionary(ByVal NewTagData As Dictionary(Of String, String))
		'***************************************************************
		'Purpose: Clears this tagged object's tags, then copies all tags from the input dictionary.
		'Inputs:  NewTagData = dictionary of tags to add to this item.
		'Outputs: None.
		'
		'***************************************************************
		ClearTagData()
		Dim NewKey As String
		Dim NewData As String
		For Each TagEntry In NewTagData
			NewKey = TagEntry.Key
			NewData = TagEntry.Value
			' Blank keys are skipped silently rather than stored.
			If Not String.IsNullOrWhiteSpace(NewKey) Then
				'if there is a key, set the tag to have that key/data pair
				Me.TagItem(NewKey) = NewData
			End If
		Next
	End Sub

	Public Sub NewTagList(ByVal NewTagData As String)
		'***************************************************************
		'Purpose: Clears this tagged object's tags, then copies all key/data pairs from the input string list.
		'Inputs:  NewTagData = string that is the list of tags to add to this item.
		'Outputs: None.
		'
		'***************************************************************
		ClearTagData()
		' Entries are read from index 1, and index 0 is never used. When no tags are found, UBound
		' stays 0 and the loop does not run.
		Dim NewTagKey(0) As String
		Dim NewTagValue(0) As String
		ReturnTagItems(NewTagData, NewTagKey, NewTagValue)
		For I As Integer = 1 To UBound(NewTagKey)
			If Not String.IsNullOrWhiteSpace(NewTagKey(I)) Then
				'if there is a key, add it to the tag list
				Me.TagItem(NewTagKey(I)) = NewTagValue(I)
			End If
		Next
	End Sub

	''' <summary>
	''' Replaces Vars entirely. Pairs and name/value parts are read from index 1. Quotes and braces
	''' are stripped from both parts before storing.
	''' </summary>
	Private Sub VarBuilder(ByVal VarList As String)
		Vars = New Collection
		Dim VarPairs() As String = ParseArray(VarList, ",", ParserMatch.BracesParensQuotes)
		For I As Integer = 1 To UBound(VarPairs)
			Dim NewVar As New Variable
			Dim AVar() As String = ParseArray(VarPairs(I), "=", ParserMatch.BracesParensQuotes)
			RemoveQuotes(AVar(1))
			RemoveBraces(AVar(1))
			RemoveQuotes(AVar(2))
			RemoveBraces(AVar(2))
			NewVar.Name = AVar(1)
			NewVar.Value = AVar(2)
			' The first variable with a given key wins; later duplicates are reported and skipped.
			If Vars.Contains(NewVar.CollectionKey) = True Then
				Notify("Error creating variables from vars() tag data: " & VarList, Priority.Orange)
				Notify("Variable '" & NewVar.Name & "' was not created because there is already a variable of that name in use. Names must be unique (per trait/modifier).", Priority.Red)
			Else
				Vars.Add(NewVar, NewVar.CollectionKey)
			End If
		Next
	End Sub

	Public Sub Clear()
		'***************************************************************
		'Purpose: A shortcut interface for InitializeData.
		'Inputs:  None.
		'Outputs: None.
		'
		'***************************************************************
		InitializeData()
	End Sub

	''' <summary>
	''' This clears more than Tags: InitializeData(True) also resets Name, NameExt, every point and
	''' level value, Description, Modes, Vars, SymbolNames and DRNotes.
	''' </summary>
	Public Sub ClearTagData()
		'***************************************************************
		'Purpose: A shortcut interface for InitializeData.
		'Inputs:  None.
		'Outputs: None.
		'
		'***************************************************************
		InitializeData(True)
	End Sub

	''' <summary>
	''' Counts bonuses per target tag. For example, two SetBonusAffectsFlag calls give a count of 2,
	''' the first Clear leaves 1, and the second removes the key. A tag that is not present is
	''' ignored. Keys use the dictionary's default case-sensitive comparer.
	''' </summary>
	Public Sub ClearBonusAffectsFlag(ByVal TargetTag As String)
		'***************************************************************
		'Purpose: Lowers the count of bonuses targeting the given tag, removing the tag when the count reaches zero.
		'Inputs:  TargetTag - the tag targeted by the bonus.
		'Outputs: None.
		'
		'***************************************************************
		'get the current value
		Dim CurCount As Integer = 0
		If HasTargetTagBonuses.ContainsKey(TargetTag) = True Then
			CurCount = HasTargetTagBonuses(TargetTag)
			CurCount -= 1
			HasTargetTagBonuses.Remove(TargetTag)
			If CurCount > 0 Then HasTargetTagBonuses.Add(TargetTag, CurCount)
		End If
	End Sub

	''' <summary>
	''' The first bonus on a tag stores 1 and each further bonus adds 1, so HasBonusAffectingTag
	''' stays True until every Set is matched by a Clear.
	''' </summary>
	Public Sub SetBonusAffectsFlag(ByVal TargetTag As String)
		'***************************************************************
		'Purpose: Sets the count of bonuses targeting the given tag to 1, increasing it if more than one bonus targets the tag.
		'Inputs:  TargetTag - the tag targeted by the bonus.
		'Outputs: None.
		'
		'***************************************************************
		'get the current value
		Dim CurCount As Integer = 0
		If HasTargetTagBonuses.ContainsKey(TargetTag) = True Then
			CurCount = HasTargetTagBonuses(TargetTag)
			CurCount += 1
			HasTargetTagBonuses.Remove(TargetTag)
			HasTargetTagBonuses.Add(TargetTag, CurCount)
		Else
			HasTargetTagBonuses.Add(TargetTag, 1)
		End If
	End Sub

	''' <summary>
	''' Presence of the key is enough, because ClearBonusAffectsFlag removes a key once its count
	''' reaches zero.
	''' </summary>
	Public Function HasBonusAffectingTag(ByVal TargetTag As String) As Boolean
		'***************************************************************
		'Purpose: Determines whether this item is subject to a bonus that affects whether a tag should add a bonus or not.
		'Inputs:  TargetTag - the tag to check for being targeted by bonus modifiers
		'Outputs: Returns True if any modifier targets the tag, or False if not.
		'
		'***************************************************************
		Dim ReturnValue As Boolean = False

		If HasTargetTagBonuses.ContainsKey(TargetTag) Then
			ReturnValue = True
		End If
		Return ReturnValue
	End Function

	''' <summary>
	''' Returns on the first qualifying bonus. A bonus qualifies if its mode filter (when set)
	''' accepts CurMode, its type is 1 or 3, it affects "otherstring", it targets this tag, it is
	''' not IgnoreMe, and no exception applies.
	''' </summary>
	Public Function AnyBonusesAffectingTagApplyToMode(ByVal CurMode As Mode, ByVal TheTargetTag As String) As Boolean
		'***************************************************************
		'Purpose: Checks each bonus affecting the tag, and returns true if any apply to the provided mode.
		'Inputs:  CurMode - a Mode object; TheTargetTag - the tag that should be modified.
		'Outputs: Returns true or false as described.
		'
		'***************************************************************
		Dim LCTag As String = LCase(TheTargetTag)
		For I As Integer = 1 To AffectedByBonuses.Count
			Dim ThisBonus As Bonus = AffectedByBonuses.Item(I)
			'check to see if the bonus has a mode in which it applies
			If ThisBonus.ByMode <> "" Then
				'if so, check to see if this mode matches that mode
				'create a variable of class TraitSelector
				Dim NewFilter As New TraitSelector
				' ByMode may already carry the leading "where". Either way the selector text
				' becomes "Modes where ...".
				If ThisBonus.ByMode.StartsWith("where") Then
					NewFilter.SetSelectors("Modes " & ThisBonus.ByMode)
				Else
					NewFilter.SetSelectors("Modes where " & ThisBonus.ByMode)
				End If
				'use the object to determine whether the mode in questions meets the criteria
				If NewFilter.ItemSatisfiesCriteria(CurMode) = False Then Continue For
			End If
			If ThisBonus.BonusType = 1 OrElse ThisBonus.BonusType = 3 Then
				If ThisBonus.Affects = "otherstring" Then
					' The bonus tag is compared with the lower-cased input, so only a lower-case
					' TargetTag can match.
					If ThisBonus.TargetTag = LCTag Then
						If ThisBonus.IgnoreMe = True Then Continue For	'ignore modifiers that have the IgnoreMe option selected
						If BonusExceptionApplies(AffectedByBonuses.Item(I)) = True Then Continue For
						Return True
					End If
				End If
			End If
		Next
		Return False
	End Function

	Public Sub New()
		'***************************************************************
		'Purpose: Initializes the class as a new object. This is only used on creation of an object from code.
		'Inputs:  None.
		'Outputs: None.
		'
		'***************************************************************
		InitializeData()
	End Sub

	''' <summary>
	''' RemoveSubstitutions must run before the full reset below sets MyOwner to Nothing; otherwise
	''' the owner would keep this trait's substitutions. TagDataOnly=True keeps identity, owner,
	''' parent key, modifiers, children and bonus links, and resets only names, point values, tags,
	''' modes, vars and notes.
	''' </summary>
	Public Sub InitializeData(Optional ByVal TagDataOnly As Boolean = False)
		'***************************************************************
		'Purpose: Sets all initial values for the object, including values for the GCATrait parent, and all sub objects.
		'Inputs:  TagDataOnly - a boolean that determines whether the full object is initialized (False) or just the tag data and associated sub-objects (True).
		'Outputs: None.
		'
		'***************************************************************
		'clear the target tag list
		If Me.MyOwner IsNot Nothing Then Me.MyOwner.RemoveSubstitutions(Me)
		If TagDataOnly = False Then
			'first: initialize the data variables that should only ever change via input file
			Me.ItemType = TraitTypes.Other
			Me.IDKey = 0
			Me.IsAborting = False
			Me.IsAdding = False
			Me.IsChanged = False
			Me.IsEditing = False
			Me.IsSelecting = False
			Me.ParentKey = ""
			Me.MyOwner = Nothing
			Me.Mods = New MultiSortedModCollection
			Me.Children = New SortedTraitCollection
			' Must follow the creation of Children, since ordering is applied to that collection.
			Me.OrderChildrenByDefault()
			'restoring the bonuslistcollection values probably isn't necessary, but let's be thorough
			Me.BonusListCollection = New StringCollection
			Me.ConditionalListCollection = New StringCollection
			'the 'affects' collections are needed for bonus identification
			Me.Affects = New SortedTraitCollection
			Me.AffectsBonuses = New BonusCollection
			Me.AffectsConditionals = New BonusCollection
			Me.AffectedByBonuses = New BonusCollection
			Me.AffectedByConditionals = New BonusCollection
			Me.GroupsIBelongTo = New Collection
			' Bonus-target counts are rebuilt only on a full reset, so they survive ClearTagData
			' and NewTagList.
			Me.HasTargetTagBonuses = New Dictionary(Of String, Integer)
		End If
		'restore default values for calculated purposes
		Me.Name = ""
		Me.NameExt = ""
		Me.BasePoints = 0
		Me.Points = 0
		Me.BaseLevel = 0
		Me.Level = 0
		Me.Score = 0
		Me.Maneuver = 0
		Me.MultPoints = 0
		Me.DefPoints = 0
		Me.BonusPoints = 0
		Me.SysPoints = 0
		Me.ExtraPoints = 0
		Me.AppPoints = 0
		Me.BaseAppPoints = 0
		Me.PreModsPoints = 0
		Me.NeedsCheck = False
		Me.TabooFailed = False
		Me.Adds = ""
		Me.Creates = ""
		Me.Description = ""
		Me.Tags = New Dictionary(Of String, String)
		Me.Modes = New ModeManager(Me)
		Me.Vars = New Collection
		Me.SymbolNames = New Collection
		Me.DRNotes = New Collection

	End Sub

	''' <summary>
	''' Modifiers, tags, DR notes, modes and vars are copied as new objects. Owner is shared.
	''' ParentKey, Children, the affects and bonus collections, SymbolNames and HasTargetTagBonuses
	''' are not copied, so Target keeps its own values for these.
	''' </summary>
	Public Sub CopyTo(ByVal Target As GCATrait)
		'***************************************************************
		'Purpose: Provides a copy of all data into a target object of the same type.
		'Inputs:  Target - the object that should receive the copy.
		'Outputs: None.
		'Modifies: Target
		'
		'***************************************************************
		Target.ItemType = Me.ItemType
		Target.IDKey = Me.IDKey
		Target.Owner = Me.Owner
		Target.IsAdding = Me.IsAdding
		Target.IsAborting = Me.IsAborting
		Target.IsChanged = Me.IsChanged
		Target.IsEditing = Me.IsEditing
		Target.IsSelecting = Me.IsSelecting
		Target.Mods = New MultiSortedModCollection
		For Each ThisMod As GCAModifier In Me.Mods
			Dim NewMod As New GCAModifier
			ThisMod.CopyTo(NewMod)
			' Copied modifiers must point to the copy, not to this trait.
			NewMod.Owner = Target
			Target.Mods.Add(NewMod, NewMod.CollectionKey)
		Next
		Target.Name = Me.Name
		Target.NameExt = Me.NameExt
		Target.BasePoints = Me.BasePoints
		Target.Points = Me.Points
		Target.BaseLevel = Me.BaseLevel
		Target.Level = Me.Level
		Target.Score = Me.Score
		Target.Maneuver = Me.Maneuver
		Target.MultPoints = Me.MultPoints
		Target.DefPoints = Me.DefPoints
		Target.BonusPoints = Me.BonusPoints
		Target.SysPoints = Me.SysPoints
		Target.ExtraPoints = Me.ExtraPoints
		Target.AppPoints = Me.AppPoints
		Target.BaseAppPoints = Me.BaseAppPoints
		Target.PreModsPoints = Me.PreModsPoints
		Target.NeedsCheck = Me.NeedsCheck
		Target.TabooFailed = Me.TabooFailed
		Target.Adds = Me.Adds
		Target.Creates = Me.Creates
		Target.Description = Me.Description
		' CopyTo for dicts
		Target.Tags = New Dictionary(Of String, String)
		For Each TagEntry In Me.Tags
			Target.Tags.Add(TagEntry.Key, TagEntry.Value)
		Next
		' Cleared rather than replaced, so Target.DRNotes must already exist, as it does for any
		' trait built through New.
		Target.DRNotes.Clear()
		For Each DRItem As String In DRNotes
			Target.DRNotes.Add(DRItem)
		Next
		' The new ModeManager is bound to Target before copying, so the copied modes belong to
		' Target.
		Target.Modes = New ModeManager(Target)
		Me.Modes.CopyTo(Target.Modes)
		Target.Vars = New Collection
		For Each var As Variable In Me.Vars
			Dim newvar As New Variable
			var.CopyTo(newvar)
			Target.Vars.Add(newvar, newvar.CollectionKey)
		Next
	End Sub

	''' <summary>
	''' Name sorting takes precedence over points, and points over a tag value. ChildrenSortOrder -1
	''' sorts descending, any other non-zero value ascending. For example, grouping by type with
	''' ascending points gives "itemlist+#,points+#".
	''' </summary>
	Public Sub OrderChildrenByDefault()
		'Order by name, type, or tag value, depending on configuration options - we're going to replace the existing order sort strategy in Children
		Dim OrderingPhrase As String = ""
		' With ChildrenSortOrder 0 the current order of Children is left untouched, and grouping
		' by type is not applied either.
		If EngineConfig.ChildrenSortOrder = 0 Then Exit Sub	'no ordering desired
		If EngineConfig.ChildrenSortByName = True Then
			'order by full name
			If EngineConfig.ChildrenSortOrder = -1 Then
				OrderingPhrase = "FullName-$"
			Else
				OrderingPhrase = "FullName+$"
			End If
		ElseIf EngineConfig.ChildrenSortByPoints = True Then
			'order by points
			If EngineConfig.ChildrenSortOrder = -1 Then
				OrderingPhrase = "points-#"
			Else
				OrderingPhrase = "points+#"
			End If
		ElseIf EngineConfig.ChildrenTagForSorting <> "" Then
			'order by the specified tag's value
			'Note that Grouping (below) by tag is reasonable, but Ordering by tag is less useful
			If EngineConfig.ChildrenSortOrder = -1 Then
				OrderingPhrase = EngineConfig.ChildrenTagForSorting & "-$"
			Else
				OrderingPhrase = EngineConfig.ChildrenTagForSorting & "+$"
			End If
		Else
			'no ordering desired
		End If
		' Grouping is placed first, so it is the primary sort key.
		If EngineConfig.ChildrenGroupByType = True Then
			'if OrderingPhrase wasn't set make it now
			If OrderingPhrase = "" Then
				OrderingPhrase = "itemlist+#"
			Else
				OrderingPhrase = "itemlist+#" & "," & OrderingPhrase
			End If
		End If
		Children.OrderBy(OrderingPhrase)
	End Sub

	''' <summary>
	''' Relies on MyOwner being set. A child that already has a parent is removed from it first. A
	''' missing old parent only produces notices, and the child is still added.
	''' </summary>
	Public Sub AddChild(ByVal refItem As GCATrait)
		'***************************************************************
		'Purpose: Adds a child trait to this trait's list of children.
		'Inputs:  refItem - the trait object to handles links for.
		'Outputs: None.
		'Modifies: Children, refItem.Parent(s), this (Trait)
		'***************************************************************
		If refItem Is Nothing Then Exit Sub
		'first, verify that the item isn't already a child of something else and remove the link - a child has only one parent
		If refItem.ParentKey <> "" Then
			Dim OldParent As GCATrait = Me.MyOwner.Items(refItem.ParentKey)
			If OldParent IsNot Nothing Then
				OldParent.RemoveChild(refItem)
			Else
				Notify("AddChild for", Priority.Red)
				Notify(Indent(1) & Me.FullName, Priority.None)
				Notify(Indent(1) & "was requested for collection key", Priority.Red)
				Notify(Indent(1) & refItem.FullName, Priority.None)
				Notify(Indent(1) & "which already had a parent with key", Priority.Red)
				Notify(Indent(1) & refItem.ParentKey, Priority.None)
				Notify(Indent(1) & "but the character has no traits with that key.", Priority.Red)
				Notify(Indent(1) & "AddChild proceeding anyway.", Priority.Blue)
			End If
		End If
		'add the target item to my list of children
		Me.Children.Add(refItem)
		If Me.Children.ErrorCode <> 0 Then
			Notify("AddChild for", Priority.Red)
			Notify(Indent(1) & Me.FullName, Priority.None)
			Notify(Indent(1) & "attempted to add child", Priority.Red)
			Notify(Indent(1) & refItem.FullName, Priority.None)
			Notify(Indent(1) & "but encountered this error:", Priority.Red)
			Select Case Me.Children.ErrorCode
				Case 1
					Notify(Indent(1) & "Duplicate Item", Priority.None)
				Case 5
					Notify(Indent(1) & "Item Doesn't Exist", Priority.None)
				Case 9
					Notify(Indent(1) & "Index out of Bounds", Priority.None)
				Case Else
					Notify(Indent(1) & "Unknown", Priority.None)
			End Select
			Notify(Indent(1) & "Child may not have been added.", Priority.Red)
		End If
		'finally, set my children's parent to be myself
		refItem.ParentKey = Me.CollectionKey()
		Me.Owner.CreateAffectsLinks(Me)
		Me.Owner.CreateAffectsLinks(refItem)
		' While save data is loading, the child and parent calculations are deferred to the
		' loader.
		If Me.MyOwner.LoadingSaveData = False Then
			'recalc handled by LoadSaved data when it finishes
			refItem.Calculate()
		End If
		refItem.Dirty = True
		Me.Dirty = True
		Me.MyOwner.Dirty(refItem.ItemType) = True
		Me.MyOwner.Dirty(Me.ItemType) = True
		If Me.MyOwner.LoadingSaveData = False Then Me.Calculate()		'because the child was added and parented(recalcs) but not calculated
		' The owner recalculates on every call, including during loading.
		Me.MyOwner.Calculate()
	End Sub

	''' <summary>
	''' Keys are read from index 1, and blank keys are skipped. An exception stops the remaining
	''' keys, but children already added stay.
	''' </summary>
	Public Sub AddChild(ByVal ChildKeys As String)
		'***************************************************************
		'Purpose: Adds the input list of child items to this trait's children.
		'Inputs:  ChildKeys - a comma-delimited string containing the item keys to be added.
		'Outputs: None.
		'Modifies: All children traits' Parent(s), Children (SortedTraitCollection), this (Trait)
		'***************************************************************
		Dim ChildKeyArray(0) As String
		ChildKeyArray = ParseArray(ChildKeys, ",", ParserMatch.None)
		Try
			For ChildIndex As Integer = 1 To UBound(ChildKeyArray)
				If ChildKeyArray(ChildIndex) <> "" Then
					If MyOwner.Items.Contains(ChildKeyArray(ChildIndex)) = True Then
						Dim refItem As GCATrait = MyOwner.Items(ChildKeyArray(ChildIndex))
						' The check compares IDKey, so a key that resolves to this same trait is
						' never made its own child.
						If refItem.IDKey = Me.IDKey Then
							Notify("AddChild for", Priority.Red)
							Notify(Indent(1) & Me.FullName, Priority.None)
							Notify(Indent(1) & "was requested for collection key", Priority.Red)
							Notify(Indent(1) & ChildKeyArray(ChildIndex), Priority.None)
							Notify(Indent(1) & "but that key is the same as the parent!", Priority.Red)
							Notify(Indent(1) & "Not adding the item as a child to itself!", Priority.Red)
						Else
							Me.AddChild(refItem)
						End If
					Else
						Notify("AddChild for", Priority.Red)
						Notify(Indent(1) & Me.FullName, Priority.None)
						Notify(Indent(1) & "was requested for collection key", Priority.Red)
						Notify(Indent(1) & ChildKeyArray(ChildIndex), Priority.None)
						Notify(Indent(1) & "but the character has no traits with that key.", Priority.Red)
					End If
				End If
			Next      'next child
		Catch ex As Exception
			Notify("GCACharacter.FileRead: " & CStr(Err.Number) & ": " & ex.Message & ControlChars.NewLine & "Stack Trace: " & ControlChars.NewLine & ex.StackTrace, Priority.None)
		End Try

	End Sub

End Class 'GCATrait
