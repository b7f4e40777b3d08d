' Handles data-file commands that copy or remove library entries: cloning mods and items, deleting
' items, categories, items selected by tag, whole mod groups, and named mods within a group. Each
' command strips quotes and braces from its names and resolves them to positions in Mods, Items or
' Cats before changing those collections. A clone copies the source's tag string without its name,
' nameext and touchlist tags, puts the new name in front, and appends a thiswasclonedfrom marker.
' If the target already exists, the clone also appends an originaldeleted marker and removes the
' target before re-adding through the data-file add routines. Errors are reported through Notify
' only when EngineConfig.CurrentlyVerbose is set, together with EngineConfig.ReadingLineNumber.
Partial Public Class GCALibrary

#Region "Private Variables"

#End Region

#Region "Public Variables"
#End Region

#Region "Public Properties"

#End Region

#Region "Delcarations"

    ''' <summary>
    ''' Handles a command of the form "group:name as group:name". It copies the source mod's tags
    ''' into a new mod under the target group and name, replacing any existing target. Returns False
    ''' when the command is malformed or the source mod does not exist, and True once the new mod
    ''' has been added.
    ''' </summary>
    Public Function DoCommandCloneMod(ByVal CommandText As String, ByVal LoadLine As String, Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean

        Dim NameOfSource As String = ""
        Dim SourceModGroup As String = ""
        Dim SourceModName As String = ""
        Dim NameOfTarget As String = ""
        Dim SourceModPosition As Integer = 0
        Dim TargetModGroup As String = ""
        Dim TargetModName As String = ""
        Dim TargetModPosition As Integer = 0
        Dim NewTag As String = ""
        Dim TagPosition As Integer
        Dim OutputText As String
        Dim tParse As Parser

        tParse = New Parser
        ' Splits on " as " only outside braces, parentheses and quotes, so a name that itself
        ' contains " as " inside braces stays whole; anything other than exactly two fields is
        ' rejected.
        tParse.LongParseWithMatching(CommandText, " as ", ParserMatch.BracesParensQuotes)
        If tParse.LongNumFields <> 2 Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_BadStructure_As
                OutputText = "#CloneMod: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        Else
            NameOfSource = Trim(tParse.LongField(1))
            NameOfTarget = Trim(tParse.LongField(2))
        End If

        If NameOfSource = "" Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_NoSourceSpecified
                OutputText = "#CloneMod: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        If NameOfTarget = "" Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_NoTargetSpecified
                OutputText = "#CloneMod: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' Outer quotes and braces come off the whole name first, so "{GroupA:Mod1}" becomes
        ' "GroupA:Mod1" before the colon is looked for.
        RemoveQuotes(NameOfSource)
        RemoveBraces(NameOfSource)
        RemoveQuotes(NameOfTarget)
        RemoveBraces(NameOfTarget)
        ' The first colon outside containers separates group from mod name; a source with no colon
        ' cannot be located in Mods and is rejected.
        TagPosition = InStrWithContainers(NameOfSource, ":", MatchContainers.BracesParensQuotes, 1)
        If TagPosition = 0 Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_CloneMod_NoSourceModGroup
                OutputText = FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        Else
            ' For "GroupA:Mod1" the colon is at 7, so the group is Left(…, 6) = "GroupA" and the
            ' name is Mid(…, 8) = "Mod1".
            SourceModGroup = Microsoft.VisualBasic.Left(NameOfSource, TagPosition - 1)
            SourceModName = Microsoft.VisualBasic.Mid(NameOfSource, TagPosition + 1)
        End If
        RemoveQuotes(SourceModGroup)
        RemoveBraces(SourceModGroup)
        RemoveQuotes(SourceModName)
        RemoveBraces(SourceModName)

        ' Mods is looked up by the lowercased group and name run together, e.g. "groupamod1"; a
        ' result of 0 means no such mod.
        SourceModPosition = Mods.IndexOf(LCase(SourceModGroup) & LCase(SourceModName))

        If SourceModPosition = 0 Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_SourceNotFound
                OutputText = "#CloneMod: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' The target needs a group just like the source, because the new mod is added under
        ' TargetModGroup.
        TagPosition = InStrWithContainers(NameOfTarget, ":", MatchContainers.BracesParensQuotes, 1)
        If TagPosition = 0 Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_NoTargetModGroup
                OutputText = "#CloneMod: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        Else
            TargetModGroup = Microsoft.VisualBasic.Left(NameOfTarget, TagPosition - 1)
            TargetModName = Microsoft.VisualBasic.Mid(NameOfTarget, TagPosition + 1)
        End If

        RemoveQuotes(TargetModGroup)
        RemoveBraces(TargetModGroup)
        RemoveQuotes(TargetModName)
        RemoveBraces(TargetModName)

        ' Unlike the source, the target does not have to exist; a 0 here just means there is
        ' nothing to replace.
        TargetModPosition = Mods.IndexOf(LCase(TargetModGroup) & LCase(TargetModName))

        ' The name tags are stripped because the new name is supplied separately at the front of
        ' the string, and touchlist is not carried into the copy.
        NewTag = Mods(SourceModPosition).TagList
        DeleteTagFromTagString(NewTag, "name")
        DeleteTagFromTagString(NewTag, "nameext")
        DeleteTagFromTagString(NewTag, "touchlist")

        ' With target "GroupB:Mod2" and source tags "x(1)", NewTag becomes
        ' "{Mod2}x(1),thiswasclonedfrom(<source full name>)".
        NewTag = "{" & TargetModName & "}" & NewTag
        NewTag = NewTag & "," & "thiswasclonedfrom(" & Mods(SourceModPosition).FullName & ")"


        ' The existing target's full name is read before DeleteMod removes it. If target and
        ' source are the same mod, the tag string has already been captured, so the clone simply
        ' replaces the original.
        If TargetModPosition > 0 Then
            NewTag = NewTag & "," & "originaldeleted(" & Mods(TargetModPosition).FullName & ")"
            DeleteMod(TargetModPosition)
        End If

        ' The copy is added under the target group, so a mod can be cloned from one group into
        ' another.
        AddModItemFromDataFile(NewTag, TargetModGroup, 2, CurrentFileBeingProcessed)

        Return True

    End Function

    ''' <summary>
    ''' Handles "prefix:name as prefix:name" for items. It copies the source item's tags under the
    ''' new name into the list chosen by the target prefix, deleting any item already there. Returns
    ''' False only for a malformed command; an unknown target prefix or a missing source still
    ''' returns True.
    ''' </summary>
    Public Function DoCommandClone(ByVal CommandText As String, ByVal LoadLine As String, Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean

        Dim Result As Boolean
        Dim TargetTypeNumber As Integer = 0
        Dim TargetListNumber As Integer
        Dim SourcePrefixTag As String = ""
        Dim FromName As String = ""
        Dim ToName As String = ""
        Dim Pos2 As Integer
        Dim NewTrait As String = ""
        Dim SourceName As String = ""
        Dim SourceExt As String = ""
        Dim NewTraitExt As String = ""
        Dim NewNamePrefix As String = ""
        Dim NewPrefix2 As String = ""
        Dim NewName2 As String = ""
        Dim NewExt2 As String = ""
        Dim OK As Boolean = True
        Dim tParse As Parser
        Dim Pos3 As Integer
        Dim ListToUse As Integer
        Dim OutputText As String

        Result = False
        OK = True
        tParse = New Parser
        Result = False
        OK = True

        'Process to separate Command and Option
        tParse.LongParseWithMatching(CommandText, " as ", ParserMatch.QuotesParens)
        ' This split matches only quotes and parentheses, not braces, unlike the mod clone.
        If tParse.LongNumFields <> 2 Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_BadStructure_As
                OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            OK = False
        Else
            FromName = Trim(tParse.LongField(1))
            ToName = Trim(tParse.LongField(2))
        End If
        ' Both empty checks run, so a command missing both names reports both problems before
        ' failing.
        If OK Then
            If FromName = "" Then
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = My.Resources.library_Command_NoSourceSpecified
                    OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                OK = False
            End If
            If ToName = "" Then
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = My.Resources.library_Command_NoTargetSpecified
                    OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                OK = False
            End If
        End If

        If OK Then
            RemoveQuotes(FromName)
            RemoveBraces(FromName)
            RemoveQuotes(ToName)
            RemoveBraces(ToName)
        End If
        If OK Then
            ' The target is split into its prefix and the rest, and the rest into name and
            ' extension. NewPrefix2 keeps name and extension together, which is what the lookup
            ' and the new tag string use.
            SepNameAndPrefix(ToName, NewNamePrefix, NewPrefix2)
            SepNameAndExt(NewPrefix2, NewName2, NewExt2)
            ' ReturnListForPrefix gives 0 for a prefix it does not know. That ends the command
            ' but returns True, so loading carries on.
            TargetListNumber = ReturnListForPrefix(NewNamePrefix)
            If TargetListNumber = 0 Then
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = "#Clone: Unknown or Unspecified Target Prefix Tag: \n{0}"
                    OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Return True
            End If
            ' Pos3 is the existing item with the target name in the target list, or 0 if there is
            ' none.
            Pos3 = ItemPositionByNameAndExt(NewPrefix2, TargetListNumber, 0)
        End If

        If OK Then
            ' The source is split the same way; SourcePrefixTag picks the list to search and
            ' NewTraitExt is the name-with-extension key.
            SepNameAndPrefix(FromName, SourcePrefixTag, NewTraitExt)
            SepNameAndExt(NewTraitExt, SourceName, SourceExt)
            ListToUse = ReturnListForPrefix(SourcePrefixTag)
            If ListToUse = 0 AndAlso EngineConfig.CurrentlyVerbose Then
                OutputText = "#Clone: Unknown or Unspecified Source Prefix Tag: \n{0}"
                OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                Return True
            End If
            ' A 0 position means the source item was not found, which is handled by the Else
            ' branch below.
            Pos2 = ItemPositionByNameAndExt(NewTraitExt, ListToUse, 0)
            If Pos2 <> 0 Then
                'Build New Modified Trait (with new name and old parameters)
                '...Remove name paragraph from trait string
                NewTrait = Items(Pos2).TagList
                DeleteTagFromTagString(NewTrait, "name")
                DeleteTagFromTagString(NewTrait, "nameext")
                DeleteTagFromTagString(NewTrait, "touchlist")
                'Add the new name to the front of the trait string
                NewTrait = "{" & NewPrefix2 & "}" & NewTrait
                NewTrait = NewTrait & "," & "thiswasclonedfrom(" & Items(Pos2).FullName & ")"
                ' Items(Pos2) is fully read before DeleteItem runs, so removing the old target
                ' cannot disturb the source position found earlier.
                If Pos3 > 0 Then
                    NewTrait = NewTrait & "," & "originaldeleted(" & Items(Pos3).FullName & ")"
                    'call deleteitem function
                    DeleteItem(Pos3)
                End If
                'Now set the trait default, etc.
                Select Case TargetListNumber
                    ' The list number from the prefix is translated into the type number
                    ' AddItemFromDataFile expects. Some list numbers map to named constants and
                    ' others to literals; for example, list 4 gives type 1 and list 12 gives type
                    ' 18.
                    Case 1
                        TargetTypeNumber = InStats
                    Case 3
                        TargetTypeNumber = InCultures
                    Case 8
                        TargetTypeNumber = InFeatures
                    Case 2
                        TargetTypeNumber = InLanguages
                    Case 4
                        TargetTypeNumber = 1
                    Case 5
                        TargetTypeNumber = 4
                    Case 6
                        TargetTypeNumber = 2
                    Case 7
                        TargetTypeNumber = 3
                    Case 9
                        TargetTypeNumber = 5
                    Case 10
                        TargetTypeNumber = 6
                    Case 11
                        TargetTypeNumber = InEquip
                    Case 12
                        TargetTypeNumber = 18
                    ' An unmatched list number is reported, but execution continues and the item
                    ' is added with TargetTypeNumber still 0.
                    Case Else
                        If EngineConfig.CurrentlyVerbose Then
                            OutputText = "#Clone: Unhandled Target Prefix Tag: \n{0}"
                            OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                            Notify(OutputText, Priority.Red)
                            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                End Select
                ' An empty third argument is passed along with the prefix-free tag string; the
                ' type number alone carries the list choice.
                AddItemFromDataFile(TargetTypeNumber, NewTrait, "", 3, CurrentFileBeingProcessed)
                Result = True
            Else
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = My.Resources.library_Command_SourceNotFound
                    OutputText = "#Clone: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                ' A missing source is reported but does not stop loading, so True is returned even
                ' though nothing was cloned.
                Return True
            End If
        End If

        ' Result stays False only when OK was cleared by a parse or empty-name failure.
        Return Result

    End Function

    ''' <summary>
    ''' Removes one item named as "prefix:name" or "prefix:name (ext)" from the list the prefix
    ''' selects. Returns True only when an item was found and deleted.
    ''' </summary>
    Public Function DoCommandDelete(ByVal CommandText As String, ByVal LoadLine As String) As Boolean

        Dim Result As Boolean
        Dim ListToDeleteFrom As Integer
        Dim TraitPrefixTag As String = ""
        Dim TraitNameExt As String = ""
        Dim TraitName As String = ""
        Dim TraitExt As String = ""
        Dim PositionToDelete As Integer
        Dim TempString As String
        Dim OutputText As String
        Dim OK As Boolean

        Result = False
        TraitPrefixTag = ""
        TraitNameExt = ""
        TraitName = ""
        TraitExt = ""

        OK = True
        TempString = Trim(CommandText)
        ' Only whitespace is trimmed here, so text consisting of nothing but quotes or braces
        ' passes this check and fails later at the lookup.
        If OK AndAlso (TempString = "") Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_NoTargetSpecified
                OutputText = "#Delete: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            OK = False
        End If

        If OK Then
            RemoveQuotes(TempString)
            RemoveBraces(TempString)
            ' After stripping, the prefix picks the list and TraitNameExt, the name with any
            ' extension, is the key searched for.
            SepNameAndPrefix(TempString, TraitPrefixTag, TraitNameExt)
            SepNameAndExt(TraitNameExt, TraitName, TraitExt)
            ListToDeleteFrom = ReturnListForPrefix(TraitPrefixTag)
            PositionToDelete = ItemPositionByNameAndExt(TraitNameExt, ListToDeleteFrom, 0)
            ' A position of 0 means not found, which is reported and returns False rather than
            ' being ignored as the clone commands do.
            If PositionToDelete > 0 Then
                DeleteItem(PositionToDelete)
                Result = True
            Else
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = My.Resources.library_Command_TargetNotFound
                    OutputText = "#Delete: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Result = False
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Removes every category whose item type matches the given type name, or every category at all
    ''' when the argument is "all".
    ''' </summary>
    Public Function DoCommandDeleteAllCats(ByVal CommandText As String, ByVal LoadLine As String) As Boolean

        Dim CurrentCatPosition As Integer
        Dim ItemTypeTag As String = ""
        Dim ItemType As Integer
        Dim OutputText As String

        ItemTypeTag = CommandText
        RemoveQuotes(ItemTypeTag)
        RemoveBraces(ItemTypeTag)
        ItemTypeTag = LCase(ItemTypeTag)
        ' "all" is not a type name, so it also yields 0; that 0 then serves as the
        ' match-everything value in the loop below.
        ItemType = GetListToUseFromName(ItemTypeTag)
        If ItemType = 0 Then
            If ItemTypeTag = "all" Then
                'Do Nothing
            Else
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = My.Resources.library_Command_InvalidTraitTypeSpecified
                    OutputText = "#DeleteAllCats: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Return False
            End If
        End If

        ' The loop walks from the end because Cats is removed from by index, and removing at i
        ' shifts later entries down; walking forward would skip the entry after each removal.
        For CurrentCatPosition = Cats.Count To 1 Step -1
            ' With ItemType = 0 the second clause is true for every entry, which is how "all"
            ' empties Cats.
            If Cats(CurrentCatPosition).ItemType = ItemType Or ItemType = 0 Then
                Cats.Remove(CurrentCatPosition)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Deletes every item that SelectItemsByTag returns for the command text. Returns False only
    ''' when that selection comes back as Nothing.
    ''' </summary>
    Public Function DoCommandDeleteByTag(ByVal CommandText As String, ByVal LoadLine As String) As Boolean

        Dim Current As SystemTrait
        Dim RetrievedCollection As Collection = SelectItemsByTag(CommandText, LoadLine)

        If RetrievedCollection Is Nothing Then Return False

        ' Items are removed by their collection key rather than by position, so removals during
        ' the loop do not shift the remaining targets.
        For Each Current In RetrievedCollection
            Items.Remove(Current.CollectionKey)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Removes categories matching both a type name and a category name given as "type, name",
    ''' comparing names without regard to case. "all" as the type matches categories of any type.
    ''' </summary>
    Public Function DoCommandDeleteCat(ByVal CommandText As String, ByVal LoadLine As String) As Boolean

        Dim ItemTypeTag As String = ""
        Dim CurrentTypePosition As Integer
        Dim ItemType As Integer
        Dim NameTag As String = ""
        Dim ParsedCommand() As String
        Dim OutputText As String

        ReDim ParsedCommand(0)
        ' Commas inside quotes do not split, so a quoted category name may contain commas.
        ParsedCommand = ParseArray(CommandText, ",", ParserMatch.Quotes)

        ' The fields are read from indexes 1 and 2, so an upper bound of exactly 2 is required;
        ' fewer or extra fields are rejected.
        If UBound(ParsedCommand) <> 2 Then
            If EngineConfig.CurrentlyVerbose Then
                OutputText = My.Resources.library_Command_BadCommand
                OutputText = "#DeleteCat: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False

        End If

        ' Both parts are lowercased before stripping. For "TypeA, \"CatB\"" this gives type tag
        ' "typea" and name "catb" once quotes and braces are removed.
        ItemTypeTag = LCase(ParsedCommand(1))
        NameTag = LCase(ParsedCommand(2))

        RemoveQuotes(ItemTypeTag)
        RemoveBraces(ItemTypeTag)
        RemoveQuotes(NameTag)
        RemoveBraces(NameTag)
        ItemType = GetListToUseFromName(ItemTypeTag)
        If ItemType = 0 Then
            If ItemTypeTag = "all" Then
                'Do Nothing
            Else
                If EngineConfig.CurrentlyVerbose Then
                    OutputText = My.Resources.library_Command_InvalidTraitTypeSpecified
                    OutputText = "#DeleteCat: " & FormatString(OutputText, LoadLine)
                    Notify(OutputText, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Return False
            End If
        End If

        For CurrentTypePosition = Cats.Count To 1 Step -1
            If Cats(CurrentTypePosition).ItemType = ItemType Or ItemType = 0 Then
                ' Category names are lowercased here to match NameTag, which was lowercased above.
                If LCase(Cats(CurrentTypePosition).Name) = NameTag Then
                    Cats.Remove(CurrentTypePosition)
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Removes every mod whose group matches the argument, ignoring case, and names each removal
    ''' when verbose. Returns True whether or not any mod matched.
    ''' </summary>
    Public Function DoCommandDeleteModGroup(ByVal CommandText As String, ByVal LoadLine As String) As Boolean

        Dim ModPosition As Integer
        Dim GroupString As String

        GroupString = CommandText.Trim
        RemoveQuotes(GroupString)
        RemoveBraces(GroupString)
        GroupString = GroupString.Trim

        ' The loop walks backwards so index-based removal does not skip the entry that moves into
        ' the removed slot.
        For ModPosition = Mods.Count To 1 Step -1
            If Mods(ModPosition).Group.ToLower = GroupString.ToLower Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify("#DeleteModGroup '" & GroupString & "': Deleting '" & Mods(ModPosition).FullName & "'.", Priority.Blue)
                End If
                Mods.Remove(ModPosition)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Handles "group mod1, mod2, …". It removes each listed mod from that group and silently skips
    ''' names that are not found. Returns False only when the group or the list is missing.
    ''' </summary>
    Public Function DoCommandDeleteModsFromGroup(ByVal CommandText As String, ByVal LoadLine As String) As Boolean

        Dim GroupString As String
        Dim ModStringArray() As String
        Dim CurrentModPosition As Integer
        Dim ItemPosition As Integer
        Dim Success As Boolean
        Dim ModListString As String

        'Seperate into Command Argument and List
        Dim tParse As New Parser
        ' The group ends at the first space outside braces, parentheses and quotes, so a group
        ' written as "{Group A}" can contain spaces.
        Dim fssp As Integer = tParse.InStrWithMatching(CommandText, " ", ParserMatch.BracesParensQuotes, 1)
        ' A result of 0 means there is no separating space, and 1 means the text starts with a
        ' space and has no group before it; both are rejected.
        If fssp <= 1 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim OutputText As String = My.Resources.library_Command_BadCommand
                OutputText = "#DeleteModsFromGroup: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If
        ' For "{GroupA} Mod1, Mod2" the space is at 9, so the group is "{GroupA}" (then "GroupA")
        ' and the list is " Mod1, Mod2", trimmed to "Mod1, Mod2".
        GroupString = Trim(Left(CommandText, fssp))
        ModListString = Trim(Mid(CommandText, fssp))
        RemoveQuotes(GroupString)
        RemoveBraces(GroupString)
        GroupString = GroupString.Trim
        ReDim ModStringArray(0)
        ModStringArray = ParseArray(ModListString, ",", ParserMatch.BracesParensQuotes)
        ' The fields start at index 1, so an upper bound of 0 means no mod names were parsed.
        If UBound(ModStringArray) = 0 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim OutputText As String = My.Resources.library_Command_BadCommand
                OutputText = "#DeleteModsFromGroup: " & FormatString(OutputText, LoadLine)
                Notify(OutputText, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If
        For CurrentModPosition = 1 To UBound(ModStringArray)
            Success = False
            RemoveQuotes(ModStringArray(CurrentModPosition))
            RemoveBraces(ModStringArray(CurrentModPosition))
            ModStringArray(CurrentModPosition) = ModStringArray(CurrentModPosition).Trim
            If ModStringArray(CurrentModPosition).Trim <> "" Then
                ' Uses the same lowercased group-plus-name key as the mod clone, e.g.
                ' "groupamod1"; blank entries are skipped before the lookup.
                ItemPosition = Mods.IndexOf(LCase(GroupString) & LCase(ModStringArray(CurrentModPosition)))
                If ItemPosition > 0 Then
                    If EngineConfig.CurrentlyVerbose Then
                        Notify("#DeleteModFromGroup '" & GroupString & "': Deleting '" & Mods(ItemPosition).FullName & "'.", Priority.Blue)
                    End If
                    Mods.Remove(ItemPosition)
                End If
            End If
        Next

        Return True

    End Function

#End Region

End Class
