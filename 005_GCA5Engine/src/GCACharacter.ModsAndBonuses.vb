Option Strict On

Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Collections.Generic

Imports System.Linq

Partial Public Class GCACharacter
#Region "Objects, Variables, Enums, and Include Statements"
#Region "Objects and Variables"
    'Class Variables for export

#End Region
#End Region

#Region "mods"

    ''' <summary>
    ''' Builds a modifier from TagListLine and attaches it to Owner. Returns 0 when a directive
    ''' or the user stops the add, or the existing IDKey when Owner already has a mod with the
    ''' same FullName; otherwise returns the new mod's key. Initmods are created first, as mods
    ''' of the new modifier rather than of Owner.
    ''' </summary>
    Function CreateNewMod(ByVal TagListLine As String, ByVal Group As String, ByVal Owner As IModifiableObject) As Long
        Dim a As Integer
        Dim NTTagList As String
        Dim InitMods As String
        Dim NewMod As New GCAModifier
        NewMod.Owner = Owner
        Dim RemovePrefix As String

        'Check for initmods and see if we need to add them before the newmod
        InitMods = ReturnTagValueExtractingTag(TagListLine, "initmods")
        Dim thisTag As String
        If InitMods <> "" Then
            Dim InitArray(0) As String
            ReDim InitArray(0)
            InitArray = ParseArray(InitMods, "|", ParserMatch.BracesParensQuotes)
            Dim UB As Integer = UBound(InitArray, 1)
            Dim NewModID As Long

            ' ParseArray results are read from index 1; element 0 is never used.
            For a = 1 To UB
                thisTag = InitArray(a)

                RemoveQuotes(InitArray(a), MatchContainers.BracesParensQuotes)
                RemoveBraces(InitArray(a), MatchContainers.BracesParensQuotes)

                InitArray(a) = InitArray(a).Trim

                'Check for #ref
                If InitArray(a).ToLower.StartsWith("#ref") Then
                    'It is a #ref, so we find the mod that was asked for 
                    'Remove the #ref and any spaces 
                    Dim modname As String = Mid(InitArray(a), 5).Trim
                    Dim ModLib As GCAModifier

                    'look for that mod in the engine's library
                    ModLib = MyLibrary.GetModifier(modname, NewMod.TagItem("mods"))
                    ' A missing reference is reported and skipped, and the remaining initmods
                    ' and the new mod itself are still processed.
                    If ModLib Is Nothing Then
                        Notify("Creating trait '" & NewMod.FullName &
                                    "' which asked for a modifier that couldn't be found: '" & InitArray(a) & "'.", Priority.Red)
                    Else
                        'Get the mod's taglist and set it.
                        thisTag = ModLib.TagList
                        ' Recursive: the referenced modifier's own initmods and directives are
                        ' handled the same way. The returned key is not checked, so a failed
                        ' entry only skips itself.
                        NewModID = CreateNewMod(thisTag, "Initial", NewMod)
                    End If
                Else
                    NTTagList = MyLibrary.ReturnModTagList(InitArray(a))

                    'We've put the pointer here rather than passing parameters to the addmodtocreation call so
                    NewModID = CreateNewMod(NTTagList, "Initial", NewMod)
                End If
            Next
        End If

        'Directive Block First
        Dim BlankAddedItems(1) As String
        'Handle Special Directives First
        BlankAddedItems(1) = "%AddedItemsList%"
        Dim DontAddMod As Boolean = False
        Dim ErrorNote As String = ""
        ' A True result vetoes the mod before anything is attached to Owner.
        DontAddMod = HandleSpecialDirectives(TagListLine, ErrorNote, BlankAddedItems)

        If DontAddMod = True Then
            'Dont add the mod
            Return 0
        End If

        ' The special pass may have written to the note and the added-items slot, so both are
        ' reset to the same starting state before the ordinary directive pass.
        DontAddMod = False
        ReDim BlankAddedItems(1)
        BlankAddedItems(1) = "%AddedItemsList%"
        ErrorNote = ""

        DontAddMod = HandleDirectives(TagListLine, ErrorNote, BlankAddedItems)

        If DontAddMod = True Then
            'Dont add the mod
            Return 0
        End If
        'End Directive Block

        NewMod.NewTagList(TagListLine, "")


        ' The group from the tag list wins; the Group argument is only a fallback.
        If NewMod.Group = "" Then NewMod.Group = Group

        Dim TLStatStr As String
        Dim TLstats(0) As String

        TLStatStr = NewMod.TagItem("tl")
        If TLStatStr <> "" Then
            ReDim TLstats(0)
            TLstats = ParseArray(TLStatStr, "-", ParserMatch.None)
            ' A "tl" of "low-high" is clamped to the character's TL. With 3-7, TL 5 stays 5,
            ' TL 2 becomes 3 and TL 9 becomes 7. A single value is kept as given. Val reads a
            ' non-numeric part as 0.
            If UBound(TLstats, 1) > 1 Then
                If Val(TLstats(1)) <= Val(TL) And Val(TLstats(2)) >= Val(TL) Then
                    NewMod.TagItem("tl") = TL
                ElseIf Val(TLstats(1)) >= Val(TL) Then
                    NewMod.TagItem("tl") = TLstats(1)
                Else
                    NewMod.TagItem("tl") = TLstats(2)
                End If
            Else
                NewMod.TagItem("tl") = TLstats(1)
            End If
        End If

        ' Duplicates are matched on FullName, ignoring case, and the existing mod's key is
        ' returned instead of adding a second copy. This runs before the addmode prompt, so
        ' re-adding an existing mod never asks the user or changes modes.
        If Not Owner.Mods Is Nothing Then
            Dim ub As Integer = Owner.Mods.Count
            For a = 1 To ub
                'Test to see if we're trying to add a mod with the same name as an existing one
                If LCase(Owner.Mods.Item(a).FullName) = LCase(NewMod.FullName) Then
                    Return Owner.Mods.Item(a).IDKey
                End If
            Next
        End If

        ' Adding an attack mode is not undone, so the user is asked first unless the config
        ' says never to ask. Cancelling returns 0 before anything is attached.
        If NewMod.TagItem("addmode") <> "" Then
            If Not EngineConfig.NeverAskAboutNewModes Then
                Dim con_dcon As New DialogOptions_Confirm
                With con_dcon
                    .Caption = "Are you sure?"
                    .CheckBoxText = "&Don't ask me this anymore."
                    .MessageText = "Are you sure you want to add this modifier?" &
                        vbLf & vbLf &
                        "Adding this modifier to the target will add a new attack mode to it, " &
                        "or possibly change an existing mode. Such a change can NOT be " &
                        "undone."
                    ' Canceled and CheckBoxChecked are read straight after RaiseEvent, so a
                    ' handler must fill them in before returning. With no handler, the
                    ' dialog's starting values decide.
                    RaiseEvent ConfirmationNeeded(Me, con_dcon)
                    If .Canceled Then Return 0
                    ' Ticking the box turns the prompt off for every later call, not just this
                    ' one.
                    If .CheckBoxChecked Then EngineConfig.NeverAskAboutNewModes = True
                End With
            End If

            ' The mode change happens before the mod has a key or is in Owner.Mods.
            ModAddsNewMode(NewMod)
        End If

        'Add the new mod to the owner's list of mods
        NewMod.IDKey = NewKey()

        'Set and reset mod specific flags
        NewMod.Flag = NewMod.Flag + 8 'IsMod
        NewMod.DeleteTag("invisible")

        ' A missing level becomes 1, so Calculate has a level to work from.
        If NewMod.TagItem("level") = "" Then
            NewMod.TagItem("level") = "1"
        End If

        NewMod.Calculate()
        ' Keyed by CollectionKey, which must be unique within Owner.Mods, since Collection.Add
        ' raises an error on a duplicate key.
        Owner.Mods.Add(NewMod, NewMod.CollectionKey)

        ' Bonuses and taboos are registered only once the mod is calculated and in Owner.Mods.
        AddBonusesFromOwner(NewMod)
        AddTaboosFromOwner(NewMod)
        Return NewMod.IDKey
    End Function

    ''' <summary>
    ''' Gets a skill from the given name (case insensitive)
    ''' </summary>
    ''' <param name="SkillTypeName">
    ''' The name of the skill type to return
    ''' </param>
    ''' <returns>
    ''' A SkillCosts object holding the requested skill type, or Nothing if no match.
    ''' </returns>
    ''' <remarks>
    ''' So, this routine shouldn't be used often outside of initial character loading
    ''' (or importing a new skill type), because we want to use skill numbers more
    ''' commonly.
    ''' </remarks>
    Public Function ReturnSkillTypeFromName(ByVal SkillTypeName As String) As SkillCosts
        ' Case-insensitive. The first match in list order wins, and an empty name returns
        ' Nothing.
        If SkillTypeName = "" Then Return Nothing
        Dim TestName As String = LCase(SkillTypeName)
        Dim SkType As SkillCosts
        For Each SkType In SkillTypes
            If LCase(SkType.Name) = TestName Then Return SkType
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the index of the requested skill referenced by a case-insensitive name.
    ''' </summary>
    ''' <param name="SkillTypeName">
    ''' The name of the skill we want to get a number from.
    ''' </param>
    ''' <returns>
    ''' The index of the requested skill or -1 if not found;
    ''' </returns>
    ''' <remarks>
    ''' Skills should ONLY be referenced by number in the program, so this call should
    ''' only be used when filling out the listing of skills (XML files, etc.).
    ''' </remarks>
    Public Function ReturnSkillTypeNumFromName(ByVal SkillTypeName As String) As Integer
        Dim a As Integer
        Dim TestName As String
        Dim ReturnVal As Integer = -1

        If SkillTypeName = "" Then Return ReturnVal

        TestName = LCase(SkillTypeName)
        ReturnVal = -1

        ' Returns the 0-based position in SkillTypes; with duplicate names, the first is
        ' returned.
        For a = 0 To SkillTypes.Count - 1
            If LCase(SkillTypes(a).Name) = TestName Then
                ReturnVal = a
                Exit For
            End If
        Next

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Each non-blank comma-separated entry becomes a category with an empty Code. The same
    ''' Category object goes into both Cats and CombinedCats.
    ''' </summary>
    Sub CheckForNewCats(ByVal NewCatList As String, ByVal ItemType As Integer)
        'This code now gets called when a category is given by an added item

        Dim CatString(0) As String
        Dim i As Integer
        ReDim CatString(0)
        CatString = ParseArray(NewCatList, ",", ParserMatch.None)

        For i = 1 To UBound(CatString, 1)
            If CatString(i) <> "" Then
                Dim NewCat As New Category
                NewCat.Name = CatString(i)
                NewCat.Code = ""
                NewCat.ItemType = ItemType

                Cats.Add(NewCat)
                CombinedCats.Add(NewCat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This runs a recursive dive through all mods within the owner and runs AddBonusesFromOwner(ThisMod)
    ''' </summary>
    ''' <param name="Owner"></param>
    ''' <remarks></remarks>
    Sub AddBonusesFromOwnerMods(ByVal Owner As IModifiableObject)
        ' A disabled or inactive owner stops the whole descent, so none of its mods add
        ' bonuses at any depth. "inactive" is trimmed but "disabled" is not, so a disabled tag
        ' of only spaces still disables.
        If Owner.TagItem("disabled") <> "" Then Exit Sub 'This item is disabled, so we don't do that
        If Trim(Owner.TagItem("inactive")) <> "" Then Exit Sub 'This item is inactive, so we don't do that


        Dim a As Integer
        Dim ub As Integer

        If Not Owner.Mods Is Nothing Then
            ub = Owner.Mods.Count
            For a = 1 To ub
                ' Only the mods' bonuses are gathered here; this routine does not add Owner's
                ' own gives.
                AddBonusesFromOwner(Owner.Mods.Item(a))
                AddBonusesFromOwnerMods(Owner.Mods.Item(a))
            Next
        End If

    End Sub

    ''' <summary>
    ''' 1.Figures which bonuses thisOwner is going to add and populates Bonuses
    ''' 2.Figures which bonuses thisOwner is going to add and *isn't* giving and populates Conditionals
    ''' 3.Figures which conditionals thisOwner is going to add and populates Conditionals
    ''' This is correct.
    ''' </summary>
    ''' <param name="Owner"></param>
    ''' <remarks></remarks>
    Sub AddBonusesFromOwner(ByVal Owner As IModifiableObject)
        If Owner.TagItem("disabled") <> "" Then Exit Sub 'This item is disabled, so we don't do that
        If Trim(Owner.TagItem("inactive")) <> "" Then Exit Sub 'This item is inactive, so we don't do that

        Dim BonusString(0) As String
        Dim a As Integer
        Dim NewBon As Bonus
        Dim WasAdded As Boolean

        Select Case LCase(Owner.TagItem("mitigated"))
            ' A "taboo" mitigation falls through to the normal path below, so its gives are
            ' added as real bonuses. Only other non-empty values send everything into
            ' Conditionals and exit.
            Case "taboo"

                'We're not doing anything to a mitigated object
                'CreateConditionalsFromOwner is the loop that handles this for the trees.

            Case ""
                'Not mitigated, fine, don't die.

            Case Else
                'There's something here.

                'We're still mitigated, but we can get here from an unmitigate/remitigate hctw. In this
                'case, we're being remitigated.
                'We add our conditionals, but aren't checking the conditionals that we're giving, which
                'are automatically added as conditionals.
                AddBonusesFromOwnerAsConditionals(Owner)
                ' Conditionals are added here because the Exit Sub skips the call at the end
                ' of the routine.
                AddConditionalsFromOwner(Owner)
                Exit Sub
        End Select

        Dim UB As Integer

        Dim GivesString As String = Owner.TagItem("gives")
        GivesString = Trim(GivesString)

        If GivesString <> "" Then
            ReDim BonusString(0)
            BonusString = ParseArray(GivesString, ",", ParserMatch.QuotesParens)

            UB = UBound(BonusString, 1)
            For a = 1 To UB
                Dim ThisBonus As String = BonusString(a)
                ' String.Contains is case-sensitive, so only these exact lower-case
                ' placeholders expand. "%chosentargets%" does not contain "%chosentarget%", so
                ' both replacements are needed.
                If ThisBonus.Contains("%chosentarget%") OrElse ThisBonus.Contains("%chosentargets%") Then
                    Dim TargString As String = Owner.TagItem("chosentargets")
                    ' With no chosentargets, the templated bonus is dropped rather than added
                    ' with the placeholder left in.
                    If TargString <> "" Then
                        Dim TargArray(0) As String
                        ReDim TargArray(0)
                        TargArray = ParseArray(TargString, ",", ParserMatch.BracesParensQuotes)

                        Dim b As Integer
                        Dim NewBonText As String

                        ' One bonus per non-blank target: a gives entry "+1 to %chosentarget%"
                        ' with chosentargets "A, B" yields "+1 to A" and "+1 to B".
                        For b = 1 To UBound(TargArray, 1)
                            RemoveQuotes(TargArray(b))
                            RemoveBraces(TargArray(b))
                            If TargArray(b).Trim <> "" Then
                                NewBonText = ThisBonus
                                ReplaceAll(NewBonText, "%chosentarget%", TargArray(b).Trim)
                                ReplaceAll(NewBonText, "%chosentargets%", TargArray(b).Trim)
                                NewBon = New Bonus
                                NewBon.Owner = Owner
                                ' Text that CreateBonusFromText rejects is skipped without
                                ' notice.
                                WasAdded = NewBon.CreateBonusFromText(NewBonText)
                                If WasAdded Then
                                    Bonuses.Add(NewBon)
                                    CreateBonusAffectsLinks(NewBon)
                                    'This needs to work on bonus
                                    PushRecalcBonus(NewBon)
                                End If
                            End If
                        Next
                    End If
                Else
                    'Create a bonus
                    NewBon = New Bonus
                    NewBon.Owner = Owner
                    WasAdded = NewBon.CreateBonusFromText(BonusString(a))

                    'Assign the bonus's links
                    If WasAdded Then
                        Bonuses.Add(NewBon)
                        CreateBonusAffectsLinks(NewBon)
                        'This needs to work on bonus
                        PushRecalcBonus(NewBon)
                    End If
                End If
            Next
        End If

        'Next, handle these items' conditionals
        'addconditionalsfromowner pushes affectslinks and recalcbonuses
        AddConditionalsFromOwner(Owner)
    End Sub

    ''' <summary>
    ''' This adds anything that owner gives to the list as a conditional bonus instead of a bonus
    ''' </summary>
    ''' <param name="Owner"></param>
    ''' <remarks></remarks>
    Sub AddBonusesFromOwnerAsConditionals(ByVal Owner As IModifiableObject)
        'Now, handle those items' gives
        Dim GivesString As String = Owner.TagItem("gives")
        ' Does no disabled or inactive check of its own. It mirrors the gives handling in
        ' AddBonusesFromOwner but files everything under Conditionals.
        GivesString = Trim(GivesString)

        If GivesString <> "" Then
            Dim BonusString(0) As String
            ReDim BonusString(0)
            BonusString = ParseArray(GivesString, ",", ParserMatch.QuotesParens)

            Dim a As Integer
            Dim UB As Integer = UBound(BonusString, 1)
            For a = 1 To UB
                Dim ThisBonus As String = BonusString(a)
                If ThisBonus.Contains("%chosentarget%") OrElse ThisBonus.Contains("%chosentargets%") Then
                    Dim TargString As String = Owner.TagItem("chosentargets")
                    If TargString <> "" Then
                        Dim TargArray(0) As String
                        ReDim TargArray(0)
                        TargArray = ParseArray(TargString, ",", ParserMatch.BracesParensQuotes)

                        Dim b As Integer
                        Dim NewBonText As String
                        Dim NewBon As Bonus
                        Dim WasAdded As Boolean

                        For b = 1 To UBound(TargArray, 1)
                            RemoveQuotes(TargArray(b))
                            RemoveBraces(TargArray(b))
                            If TargArray(b).Trim <> "" Then
                                NewBonText = ThisBonus
                                ReplaceAll(NewBonText, "%chosentarget%", TargArray(b).Trim)
                                ReplaceAll(NewBonText, "%chosentargets%", TargArray(b).Trim)
                                NewBon = New Bonus
                                NewBon.Owner = Owner
                                WasAdded = NewBon.CreateBonusFromText(NewBonText)
                                If WasAdded Then
                                    ' A note set by the bonus text is kept; only a blank note
                                    ' gets the default.
                                    If NewBon.Notes = "" Then NewBon.Notes = "mitigator does not apply"
                                    Conditionals.Add(NewBon)
                                    CreateConditionalAffectsLinks(NewBon)
                                    'This needs to work on bonus
                                    PushRecalcBonus(NewBon)
                                End If
                            End If
                        Next
                    End If
                Else
                    'Create a bonus
                    Dim NewBon As New Bonus
                    NewBon.Owner = Owner
                    Dim WasAdded As Boolean = NewBon.CreateBonusFromText(BonusString(a))

                    'Assign the bonus's links
                    If WasAdded Then
                        If NewBon.Notes = "" Then NewBon.Notes = "mitigator does not apply"
                        Conditionals.Add(NewBon)
                        CreateConditionalAffectsLinks(NewBon)
                        'This needs to work on bonus
                        PushRecalcBonus(NewBon)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This adds all conditional bonuses that Owner has, into the conditionals collection
    ''' </summary>
    ''' <param name="Owner"></param>
    ''' <remarks></remarks>
    Sub AddConditionalsFromOwner(ByVal Owner As IModifiableObject)
        'Conditionals
        Dim ConString(0) As String

        ' Unlike mitigated gives, entries from the conditional tag never get a default note.
        Dim ConditionalString As String = Owner.TagItem("conditional")
        ConditionalString = Trim(ConditionalString)

        If ConditionalString <> "" Then
            ReDim ConString(0)
            ConString = ParseArray(ConditionalString, ",", ParserMatch.QuotesParens)

            Dim a As Integer
            Dim UB As Integer = UBound(ConString, 1)
            For a = 1 To UB
                Dim ThisConditional As String = ConString(a)
                If ThisConditional.Contains("%chosentarget%") OrElse ThisConditional.Contains("%chosentargets%") Then
                    Dim TargString As String = Owner.TagItem("chosentargets")
                    If TargString <> "" Then
                        Dim TargArray(0) As String
                        ReDim TargArray(0)
                        TargArray = ParseArray(TargString, ",", ParserMatch.BracesParensQuotes)

                        Dim b As Integer
                        Dim NewBonText As String
                        Dim NewBon As Bonus
                        Dim WasAdded As Boolean

                        For b = 1 To UBound(TargArray, 1)
                            RemoveQuotes(TargArray(b))
                            RemoveBraces(TargArray(b))
                            If TargArray(b).Trim <> "" Then
                                NewBonText = ThisConditional
                                ReplaceAll(NewBonText, "%chosentarget%", TargArray(b).Trim)
                                ReplaceAll(NewBonText, "%chosentargets%", TargArray(b).Trim)
                                NewBon = New Bonus
                                NewBon.Owner = Owner
                                WasAdded = NewBon.CreateBonusFromText(NewBonText)
                                If WasAdded Then
                                    Conditionals.Add(NewBon)
                                    CreateConditionalAffectsLinks(NewBon)
                                    'This needs to work on bonus
                                    PushRecalcBonus(NewBon)
                                End If
                            End If
                        Next
                    End If
                Else
                    'Create a bonus
                    Dim NewBon As New Bonus
                    NewBon.Owner = Owner
                    Dim WasAdded As Boolean = NewBon.CreateBonusFromText(ConString(a))

                    'Assign the bonus's links
                    If WasAdded Then
                        Conditionals.Add(NewBon)
                        CreateConditionalAffectsLinks(NewBon)
                        'This needs to work on bonus
                        PushRecalcBonus(NewBon)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Each entry of the taboo tag becomes one Taboo tied to Owner. There is no disabled or
    ''' inactive check here.
    ''' </summary>
    Sub AddTaboosFromOwner(ByVal Owner As IModifiableObject)
        Dim TabooString As String = Owner.TagItem("taboo")
        TabooString = Trim(TabooString)
        If TabooString = "" Then Exit Sub
        Dim TabooArray(0) As String
        ReDim TabooArray(0)
        TabooArray = ParseArray(TabooString, ",", ParserMatch.QuotesParens)
        Dim AddTab As Taboo
        Dim a As Integer
        For a = 1 To UBound(TabooArray, 1)
            AddTab = New Taboo
            AddTab.Owner = Owner
            AddTab.TabooItem = TabooArray(a)
            Taboos.Add(AddTab)
        Next
    End Sub

    'A set of bonuses that are substituted. We're using a double dictionary to allow for quick lookup 
    'of the substitutions
    Sub AddSubtitutions(ByVal SubsTrait As GCATrait, ByVal subSpec As String)
        'We're passed in a string something like "skill:fast-draw, fascinate:oratory". 
        Dim RealName As String = ""
        Dim SubType As String = ""
        Dim list As Integer = 0

        'Sanity checking
        If SubsTrait Is Nothing Then Exit Sub

        'We're going in and adding a call to this solely for items that have a name we want to substitute, so we already have
        'a trait, and it has a substitution string. Find the subtitution string, pass it in here, break it up, and add the subs for it
        Dim subtstring() As String = ParseArray(subSpec, ",", ParserMatch.BracesParensQuotes)

        For Each Substring As String In subtstring
            RemoveQuotes(Substring)
            RemoveBraces(Substring)

            If Substring.Trim <> "" Then

                'Break the substring into a name and type and list, and creating some searchable text
                SepNameAndPrefix(Substring, RealName, SubType)
                'Strip the prefix out of the type and find the attached list for it
                list = ReturnListForPrefix(RealName)  'Also uses GetListPrefix(). Lower-cases type.

                ' Keys are the list prefix, a colon and the name, lower-cased, because
                ' Dictionary keys are case-sensitive. SubsForMeList builds its lookup keys the
                ' same way.
                Dim ThingIWantToFind As String = ReturnListPrefix(list) & ":"
                ThingIWantToFind += SubType 'Assuming we've got a full name and we what we replace it with
                ThingIWantToFind = ThingIWantToFind.ToLower

                'OK, with all that in hand, find that inner collection, grab it, and add the traittype->SubsTrait sub
                If Substitutions.ContainsKey(ThingIWantToFind) Then
                    'We've already got this one in the list. Ain't it great when that happens?
                    If Substitutions(ThingIWantToFind).Contains(SubsTrait.CollectionKey) Then
                        'We've already seen all of this and put it in. It probably came up twice in the same string or something like that
                        'No more processing needed
                        Continue For
                    Else
                        'Add this one
                        Substitutions(ThingIWantToFind).Add(SubsTrait, SubsTrait.CollectionKey)
                    End If
                Else
                    'Add the dictionary item and the collection
                    Substitutions.Add(ThingIWantToFind, New Collection)
                    ' The inner Collection is keyed by CollectionKey, so one trait appears at
                    ' most once per name. Collection.Add raises an error on a duplicate key,
                    ' which is why Contains is checked first in the other branch.
                    Substitutions(ThingIWantToFind).Add(SubsTrait, SubsTrait.CollectionKey)
                End If
            End If
        Next
    End Sub

    Sub RemoveSubstitutions(ByVal SubsTrait As GCATrait)
        'This is called when we're doing a remove. The trait is given to us again, so we can just run through all
        'of those substitutions and remove Subs
        If SubsTrait Is Nothing Then Exit Sub

        Dim KVColl As Collection
        Dim TempCol As New Collection
        Dim SubKVP As KeyValuePair(Of String, Collection)

        'Collect the first level
        For Each SubKVP In Substitutions
            ' Empty entries are only noted here and are removed in the second loop, because a
            ' Dictionary cannot be changed while it is being enumerated. Changing the inner
            ' Collection during the loop is allowed.
            KVColl = SubKVP.Value
            If KVColl.Contains(SubsTrait.CollectionKey) Then
                KVColl.Remove(SubsTrait.CollectionKey)
                ' Keys left with no traits are dropped, so every key kept has at least one
                ' substituting trait.
                If KVColl.Count = 0 Then TempCol.Add(SubKVP)
            End If
        Next

        'Run through and remove the items with empty collections
        For Each SubKVP In TempCol
            Substitutions.Remove(SubKVP.Key)
        Next

    End Sub

    'Returns a collection of strings that can be searched for the substitutions for this item
    Function ISubForList(ByVal SubsTrait As GCATrait) As Collection
        ' Returns the lookup keys this trait substitutes for, each stored under itself as key.
        ' Returns an empty Collection for Nothing or when there are no matches.
        Dim KVColl As Collection
        Dim TempCol As New Collection
        Dim SubKVP As KeyValuePair(Of String, Collection)

        'Sanity check 
        If SubsTrait Is Nothing Then Return TempCol

        'Collect the first level
        For Each SubKVP In Substitutions
            KVColl = SubKVP.Value
            If KVColl.Contains(SubsTrait.CollectionKey) Then
                TempCol.Add(SubKVP.Key, SubKVP.Key)
            End If
        Next
        Return TempCol
    End Function

    'Parses the substitutions dictionary looking for listed substitutions for the passed trait.
    'Returns a list of the collection key for each substituted item
    Function SubsForMeList(ByVal SubsTrait As GCATrait) As Collection
        ' Gathers traits registered under either FullName or Name. A trait found under both is
        ' returned once, matched by CollectionKey.
        Dim KeyList As New Collection

        If SubsTrait Is Nothing Then Return KeyList

        Dim ThingIWantToFind As String = ReturnListPrefix(SubsTrait.ItemType) & ":"
        ThingIWantToFind += SubsTrait.FullName
        ThingIWantToFind = ThingIWantToFind.ToLower

        If Substitutions.ContainsKey(ThingIWantToFind) Then
            For Each TraitItem As GCATrait In Substitutions(ThingIWantToFind)
                If Not KeyList.Contains(TraitItem.CollectionKey) Then KeyList.Add(TraitItem, TraitItem.CollectionKey)
            Next
        End If

        'TheList(FoundItems).TestForSubstitutions returns a list of everything that substitutes FoundItems, so we can just run it here.
        ThingIWantToFind = ReturnListPrefix(SubsTrait.ItemType) & ":"
        ThingIWantToFind += SubsTrait.Name
        ThingIWantToFind = ThingIWantToFind.ToLower

        If Substitutions.ContainsKey(ThingIWantToFind) Then
            For Each TraitItem As GCATrait In Substitutions(ThingIWantToFind)
                If Not KeyList.Contains(TraitItem.CollectionKey) Then KeyList.Add(TraitItem, TraitItem.CollectionKey)
            Next
        End If
        Return KeyList
    End Function

    '#Returns a value and we notify
    'Handles all triggers
    Function HandleTriggers(ByVal newItem As GCATrait) As Boolean
        'This returns a value and also reports problems

        'Trigger syntax: trigger:addadditive(New-Damage)|adds(New-Armor)

        Dim Added As New Collection 'This are the new triggered items to be addedd
        Dim AddedInSel As New Collection 'These are the new triggered items to be added whether or not the begin selection

        'Variable to cover that we need to error out if we run into a bad situation during a bulk selection
        Dim ErrNeedsToExit As Boolean

        ' Slot 1 holds the added-items placeholder that directives may fill in.
        Dim TriggerNotes() As String = {"", "%AddedItemsList%"} 'Added items is the second note. There are other holding spots in the array that are replaced by the app, not here.
        Dim ReportError As Boolean = False

        Dim TriggerString As String = newItem.TagItem("triggers")
        ' No triggers returns False, the same result as success.
        If TriggerString = "" Then Return False

        Dim TagNamesList(0) As String 'The exact names for each tag - triggers, removesbytag, etc.
        Dim TagValuesList(0) As String 'The values for each tag -value alltags, all
        ' ReturnTagItems fills both arrays from index 1; entries left as Nothing are skipped
        ' below.
        ReturnTagItems(TriggerString, TagNamesList, TagValuesList)

        Dim intUB As Integer = 0

        'Right now, we need to get an idea of how many selecttraits might fire off (using the comma-select mod)
        Dim FoundMods As Integer = 0
        Dim i As Integer
        Dim TagNoteText As String

        'Count the selects so we have some idea of how much RAM we're going to need
        For i = 1 To UBound(TagNamesList, 1)
            If TagNamesList(i) IsNot Nothing Then
                ' FoundMods is the total number of select tags and intUB is the 1-based number
                ' of the current one. With two select tags, HandleSelect sees 1 of 2, then 2
                ' of 2.
                If TagNamesList(i).StartsWith("select") Then FoundMods += 1
            End If
        Next

        intUB = 0
        'Run the loop
        For i = 1 To UBound(TagNamesList, 1)
            If TagNamesList(i) IsNot Nothing Then
                TagNoteText = TagValuesList(i)
                ' $ expressions are solved before # directives are handled, so directives and
                ' the handlers below see the resolved text.
                If TagNoteText.Contains("$") Then
                    'We're going to strip out the $'s here, so we can use CreateBonusAffectsLinks
                    'This makes newly gained modifiers work properly.
                    TagNoteText = TextFunctionSolver(TagNoteText, newItem)
                End If
                If TagNoteText.Contains("#") Then
                    Dim ErrorNote As String = ""
                    'Sort directives. We're not passing selected traits right now.
                    ReportError = HandleSelectXDirectives(TagNoteText, ErrorNote, TriggerNotes)
                    ' A directive error ends the run at once. Triggers already handled stay in
                    ' effect and nothing is rolled back.
                    If ReportError Then Return ReportError
                End If


                'Figure out the target(s) of the trigger and call the appropriate routine (adds, removes, etc.)
                Select Case TagNamesList(i)
                    ' Names are matched case-sensitively under the default binary compare. A
                    ' tag that is not listed and does not start with "select" triggers
                    ' nothing.
                    Case "addmods"
                        HandleAddMods(newItem, TagNoteText)
                    Case "addorset", "addsorsets", "addsorincreases", "addorincrease"
                        HandleAddOrIncrease(newItem, TagNoteText)
                    Case "adds"
                        HandleAdds(newItem, TagNoteText)
                    Case "bodytype"
                        HandleBodyType(newItem, TagNoteText)
                    Case "charheight"
                        HandleCharHeight(newItem, TagNoteText)
                    Case "charweight"
                        HandleCharWeight(newItem, TagNoteText)
                    Case "childof"
                        HandleChildOf(newItem, TagNoteText)
                    Case "creates"
                        HandleCreates(newItem, TagNoteText)
                    Case "loadout"
                        HandleLoadout(newItem, TagNoteText)
                    Case "setloadout"
                        HandleSetLoadout(newItem, TagNoteText)
                    Case "mergetags"
                        HandleMergeTags(newItem, TagNoteText)
                    Case "message"
                        HandleMessage(newItem, TagNoteText)
                    Case "parentof"
                        HandleParentOf(newItem, TagNoteText)
                    Case "race"
                        HandleRace(newItem, TagNoteText)
                    Case "removemods"
                        HandleRemoveMods(newItem, TagNoteText)
                    Case "removes"
                        HandleRemoves(newItem, TagNoteText)
                    Case "removesbytag"
                        HandleRemovesByTag(newItem, TagNoteText)
                    Case "replacetags"
                        HandleReplaceTags(newItem, TagNoteText)
                    Case "sets"
                        HandleSets(newItem, TagNoteText)
                    Case Else
                        ' Select tags run in tag order, after any trigger listed before them.
                        If TagNamesList(i).StartsWith("select") Then
                            intUB += 1

                            'Collection of things that will be added by the listing. a) Don't dump out and error when we hit
                            '2 commas and b) have some idea of how much RAM we're going to use.
                            'We're doing these selections after the addmods, so that it's a comma sep list of arbitrary adds/sets/removes
                            ErrNeedsToExit = False

                            'Holds the newly added items
                            Dim AddedNewHavResults As New SortedTraitCollection
                            'Holds the newly added items as well as those added if we don't get a fail
                            Dim IfAddedResults As New SortedTraitCollection

                            'run the resolve
                            ErrNeedsToExit = HandleSelect(newItem, intUB, AddedNewHavResults, IfAddedResults,
                                                 FoundMods, TagNoteText)

                            Dim TestItem As GCATrait

                            'Add the newly added/special items to the 'targets to link to' collection and the 'targets to delete'
                            'Added is the general list, which we use if we don't have an error. AddedInSel is a list 
                            'of the things added if we did have an error.
                            For Each TestItem In IfAddedResults
                                ' During this call, Added gathers every select's
                                ' IfAddedResults and AddedInSel gathers every select's
                                ' AddedNewHavResults. Each holds an item once per
                                ' CollectionKey.
                                If Not Added.Contains(TestItem.CollectionKey) Then
                                    'We're in no-error land. Add 'em in
                                    Added.Add(TestItem, TestItem.CollectionKey)
                                End If
                            Next
                            For Each TestItem In AddedNewHavResults
                                If Not AddedInSel.Contains(TestItem.CollectionKey) Then
                                    'We're in no-error land. Add 'em in
                                    AddedInSel.Add(TestItem, TestItem.CollectionKey)
                                End If
                            Next

                            ' On failure, items in AddedInSel are first taken out of Added,
                            ' and whatever is left in Added is removed from the character.
                            ' Items from adds, sets and other non-select triggers handled
                            ' earlier are not undone.
                            If ErrNeedsToExit Then
                                'This is an error situation, so we fail and release the trait
                                'Release all the items that were added no matter what happened and get outta here
                                For Each TestItem In AddedInSel
                                    'That we added through this select
                                    Added.Remove(TestItem.CollectionKey)
                                Next
                                For Each TestItem In Added
                                    'There an RefreshList for ALL that's been added. We may try to push multiple times
                                    'but, at this point, we don't care
                                    RefreshList(TestItem.ItemType) = True
                                    ' Each removed item's list is flagged for refresh; setting
                                    ' the same flag more than once has no further effect.
                                    RemoveItem(TestItem.CollectionKey)
                                Next
                                Added = Nothing
                                AddedInSel = Nothing

                                'Quit
                                Return True
                            End If
                        End If
                        ' This check sits inside Case Else, so ItemsChanged is raised after
                        ' each select, and after any unmatched tag, whenever Added is
                        ' non-empty. It can fire more than once per call.
                        If Added.Count > 0 Then
                            RefreshList(newItem.ItemType) = True
                            RaiseEvent ItemsChanged(Me)
                        End If
                End Select

            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sends a message to the message routine
    ''' </summary>
    ''' <param name="newItem"></param>
    ''' <param name="TagText"></param>
    ''' <remarks></remarks>
    Public Sub HandleMessage(ByVal newItem As GCATrait, ByVal TagText As String)
        ' An empty message shows nothing, and this overload does not use newItem.
        If TagText = "" Then Exit Sub
        DoMessageMainPart(TagText)
    End Sub

    ''' <summary>
    ''' The message tag is deleted before the message is shown, so a second call on the same
    ''' trait shows nothing.
    ''' </summary>
    Public Sub HandleMessage(ByVal newItem As GCATrait)
        Dim MessageString As String = newItem.TagItem("message")
        If MessageString = "" Then Exit Sub
        newItem.DeleteTag("message")
        HandleMessage(newItem, MessageString)
    End Sub

#End Region

#Region "Custom Deserialization"

#End Region


End Class
