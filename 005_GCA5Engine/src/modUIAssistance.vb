#Region "Imports statements"

Imports System.Text
Imports System.Xml
Imports System.Speech.Synthesis
Imports System.Windows.Forms

#End Region

Public Module modUIAssistance

#Region "Module-level objects"

    ''' <summary>
    ''' Nothing until InitializeLogging runs. WorkPrint and Notify return silently in that state,
    ''' while the add and remove methods need the lists to exist.
    ''' </summary>
    Private WorkPrintTargets As List(Of IWorkPrinter)
    Private NotifyTargets As List(Of INotify)
    ''' <summary>
    ''' Nothing means speech is off, and Speak and SpeakAsync then only notify.
    ''' </summary>
    Private Speaker As SpeechSynthesizer

#End Region

#Region "Support functions"

    ''' <summary>
    ''' Calling again replaces both lists, so targets registered earlier stop receiving messages.
    ''' With AllowSpeech False an existing synthesizer is kept, not cleared.
    ''' </summary>
    Public Sub InitializeLogging(Optional ByVal AllowSpeech As Boolean = False)

        ' Initialize the module-level objects
        WorkPrintTargets = New List(Of IWorkPrinter)
        NotifyTargets = New List(Of INotify)
        If AllowSpeech Then
            Speaker = New SpeechSynthesizer
            Speaker.SelectVoiceByHints(VoiceGender.Female, VoiceAge.Adult)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when a synthesizer already exists, so a voice picked with SelectSpeaker is not
    ''' overwritten.
    ''' </summary>
    Public Sub ActivateSpeech()

        ' Enable speaking.
        If Speaker IsNot Nothing Then Exit Sub
        Speaker = New SpeechSynthesizer
        Speaker.SelectVoiceByHints(VoiceGender.Female, VoiceAge.Adult)

    End Sub

    ''' <summary>
    ''' If speech was never activated, both attempts below fail, and Speaker stays Nothing after the
    ''' notices are sent.
    ''' </summary>
    Public Sub SelectSpeaker(ByVal name As String)

        ' Sets the active speaker for the speech synthesizer.
        Try
            ' First attempt tries to select the named voice the user has intentionally requested.
            Speaker.SelectVoice(name)
            ' Success returns here. Every failure falls through to the hint-based fallback below.
            Exit Sub
        Catch argEx As ArgumentException
            ' The error occurs because the desired voice isn't installed...
            Notify("SelectSpeaker: " & Err.Number & ": " & argEx.Message, Priority.None)

            ' Try setting the voice by hints using something indistinguishable from default.
        Catch ex As Exception
            ' That failed, too. Give up and set speaker to nothing so talk won't work.
            Notify("SelectSpeaker: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
        End Try

        ' Last ditch: set the voice to something reasonable so there is a chance the application
        ' will still talk.
        Notify("Unable to set your desired voice.", Priority.Red)
        Try
            Speaker.SelectVoiceByHints(VoiceGender.Neutral, VoiceAge.Child)
        Catch ex As Exception
            ' Clearing Speaker turns speech off module-wide until ActivateSpeech or
            ' InitializeLogging creates a new one.
            Speaker = Nothing
            Notify("No voice was set.", Priority.Red)
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' List.Add accepts duplicates, so a target added twice gets every message twice. Remove takes
    ''' out one occurrence.
    ''' </summary>
    Public Sub WorkPrintTargetAdd(ByVal TargetForm As IWorkPrinter)

        ' Add a new target to the list.
        WorkPrintTargets.Add(TargetForm)

    End Sub

    Public Sub WorkPrintTargetRemove(ByVal TargetForm As IWorkPrinter)

        ' Remove a target from the list.
        WorkPrintTargets.Remove(TargetForm)

    End Sub

#End Region

#Region "Work Print/Notify/Speak methods"

    Public Sub WorkPrint(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None)

        ' Routs the work print text to the program's log and to all instantiated print targets.
        EngineConfig.LogPrint(LogText, Priority)
        If WorkPrintTargets Is Nothing Then Exit Sub
        For Each WorkPrintTarget As IWorkPrinter In WorkPrintTargets
            WorkPrintTarget.WorkPrint(LogText, Priority)
            WorkPrintTarget.Refresh()
        Next

    End Sub

    ''' <summary>
    ''' Duplicates are kept here as well, so a twice-added target is notified twice.
    ''' </summary>
    Public Sub NotifyTargetAdd(ByVal TargetForm As INotify)

        ' Add a new target to the list.
        NotifyTargets.Add(TargetForm)

    End Sub

    Public Sub NotifyTargetRemove(ByVal TargetForm As INotify)

        ' Remove a target from the list.
        NotifyTargets.Remove(TargetForm)

    End Sub

    Public Sub Notify(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None)

        ' Routs the notify text to all instantiated notify targets.
        Dim NotifyTarget As INotify

        ' Skip if there are no targets instantiated yet.
        If NotifyTargets Is Nothing Then Exit Sub

        ' Notify all targets.
        For Each NotifyTarget In NotifyTargets
            NotifyTarget.Notify(LogText, Priority)
        Next

    End Sub

    Public Sub WorkPrintAndNotify(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None)

        ' Combines Work Print and Notify methods into a single call.
        WorkPrint(LogText, Priority)
        ' WorkPrint runs first, then Notify, and both skip silently before InitializeLogging.
        Notify(LogText, Priority)

    End Sub

    Public Sub Speak(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None)

        ' Routs the notify text to all instantiated notify targets.
        Dim NotifyTarget As INotify

        ' Notify all targets.
        For Each NotifyTarget In NotifyTargets
            NotifyTarget.Notify(LogText, Priority)
        Next
        ' Speak blocks until the utterance has finished.
        If Speaker IsNot Nothing Then Speaker.Speak(LogText)

    End Sub

    Public Sub SpeakAsync(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None)

        ' Routs the notify text to all instantiated notify targets.
        Dim NotifyTarget As INotify

        ' Notify all targets.
        For Each NotifyTarget In NotifyTargets
            NotifyTarget.Notify(LogText, Priority)
        Next
        ' SpeakAsync queues the utterance and returns at once.
        If Speaker IsNot Nothing Then Speaker.SpeakAsync(LogText)

    End Sub

#End Region

#Region "Resync"

    ''' <summary>
    ''' Only DB, DR and HP survive the rebuild, matched by part Name. Parts whose names left the
    ''' library are dropped, and new parts keep library defaults. The default body is handled first,
    ''' then each loadout body.
    ''' </summary>
    Public Sub ResyncBody(ByVal WorkChar As GCACharacter)

        ' Purpose: Rebuilds the character's body.
        ' It does this by copying the current hit point and damage mods to
        ' a temp collection, re-initializing the body, then copying the HP and DR values
        ' to the parts still found in the new body. Items which no longer exist are lost.
        ' For personal body parts and capacities that are the same, any important data
        ' such as HP, DR, Capacity, Freeze status, Current Location, etc,
        ' is simply overwritten with the values in the temp collection.

        ' This really only has to be done so the item order matches a copy that's
        ' straight from the library. We use a temp body collection to store things while
        ' we're working so we don't lose any modifiers.
        Dim FrozenBody As New Body
        Dim FrozenLoad As Body
        Dim LoadOut As LoadOut

        ' Generic body loop vars.
        Dim LoadOutCounter As Integer
        Dim BodyPartCounter As Integer
        Dim FrozenPartCounter As Integer

        ' Body Part pointers
        Dim WorkBodyPart As BodyItem
        Dim FrozenPart As BodyItem

        ' Copy the default body.
        WorkChar.DefaultBody.CopyTo(FrozenBody)

        ' Re-initialize the collection.
        WorkChar.InitBody()

        ' Work the body again and copy the values from the old to the new.
        For BodyPartCounter = 1 To WorkChar.DefaultBody.Count

            ' Point to the part in the default body.
            WorkBodyPart = WorkChar.DefaultBody.Item(BodyPartCounter)

            ' Look for a match in the old list.
            For FrozenPartCounter = 1 To FrozenBody.Count

                ' Point to the part in the alterable default body.
                FrozenPart = FrozenBody.Item(FrozenPartCounter)

                ' If they're the same, copy the values.
                If WorkBodyPart.Name = FrozenPart.Name Then
                    ' The copies sit between Freeze = True and Freeze = False, so keep any added
                    ' field inside that pair. If the old body holds two parts with the same name,
                    ' only the first one is used.
                    WorkBodyPart.Freeze = True
                    WorkBodyPart.DB = FrozenPart.DB
                    WorkBodyPart.DR = FrozenPart.DR
                    WorkBodyPart.HP = FrozenPart.HP
                    WorkBodyPart.Freeze = False
                    Exit For
                End If
            Next
        Next

        ' Resync all loadout bodies.
        For LoadOutCounter = 1 To WorkChar.LoadOuts.Count

            ' Point to the loadout.
            LoadOut = WorkChar.LoadOuts.Item(LoadOutCounter)

            ' Point to the loadout body.
            FrozenLoad = LoadOut.Body

            ' Clear the temp collection and copy the load body to it.
            FrozenBody = New Body
            ' The snapshot must be taken before InitBody, because the old DB, DR and HP are read
            ' back from FrozenBody afterwards. A fresh Body for each loadout keeps one loadout's
            ' parts from matching another's.
            FrozenLoad.CopyTo(FrozenBody)

            ' Re-initilize the load body.
            WorkChar.InitBody(FrozenLoad, FrozenLoad.Name)

            ' Work the body again and copy the values from the old to the new.
            For BodyPartCounter = 1 To FrozenLoad.Count

                ' Point to the part in the load body.
                WorkBodyPart = FrozenLoad.Item(BodyPartCounter)

                ' Look for a match in the old list.
                For FrozenPartCounter = 1 To FrozenBody.Count

                    ' Point to the part in the alterable default body.
                    FrozenPart = FrozenBody.Item(FrozenPartCounter)

                    ' If they're the same, copy the values.
                    If WorkBodyPart.Name = FrozenPart.Name Then
                        WorkBodyPart.Freeze = True
                        WorkBodyPart.DB = FrozenPart.DB
                        WorkBodyPart.DR = FrozenPart.DR
                        WorkBodyPart.HP = FrozenPart.HP
                        WorkBodyPart.Freeze = False
                        Exit For
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Resyncs list ListNum in place. Each trait ends in one of three states: resynced, skipped for
    ''' NoResync, or appended to UnsyncedItems. The caller shares UnsyncedItems across lists, so one
    ''' report covers everything.
    ''' </summary>
    Public Sub ResyncTraitList(ByVal WorkChar As GCACharacter, _
                                        ByVal ListNum As Integer, _
                                        ByVal UnsyncedItems As Collection)

        ' Purpose: Procedure to resync a given trait collection from the programs
        ' Library.

        ' Traverse each item collection (per type) in the character and resync
        ' the items contained in it with the library.

        Dim CurChar As GCACharacter = WorkChar
        Dim CurItems As SortedTraitCollection = CurChar.ItemsByType(ListNum)
        Dim [Lib] As GCALibrary = CurChar.Library
        Dim LibItems As SortedSystemTraitCollection = CurChar.Library.Items

        ' Make quick references to the library and character...
        Dim CurKey As String
        Dim CurLevel As Integer
        Dim CurBasedOn As String
        Dim Schemes As SystemTrait
        Dim CurTrait As GCATrait
        Dim Found As Boolean
        Dim FrozenLevel As Integer
        Dim FrozenCost As Double
        Dim TagCount As Integer
        Dim TriggerValue As String
        Dim ModeCount As Integer
        Dim Name As String
        Dim NameExt As String
        Dim FullName As String
        Dim ItemType As Integer
        Dim Cost As Double
        Dim Level As Integer
        Dim HoldTags As Collection
        Dim TagName As String
        Dim SynclibCounter As Integer
        Dim TagValue As String

        ' Loop through all character items.
        For CurItemCounter As Integer = 1 To CurItems.Count

            ' Point to trait
            CurTrait = CurItems.Item(CurItemCounter)

            ' Set found to 0 to maintain the feeling that everything is OK.
            Found = False

            ' Get a quick copy of the current traits basic data
            Name = CurTrait.Name
            NameExt = CurTrait.NameExt
            FullName = CurTrait.FullName
            ItemType = CurTrait.ItemType
            Cost = CurTrait.BasePoints
            ' These base values are captured now because ClearTagData and RemoveSystemTraitTags
            ' wipe the trait's tags later. They are written back after the library tags have been
            ' applied.
            Level = CurTrait.BaseLevel

            CurLevel = CurTrait.Level


            ' If it's frozen, capture the frozen cost and level...
            FrozenLevel = Val(CurTrait.TagItem("frozenlevel"))
            ' Val yields 0 for an empty or non-numeric tag, so 0 stands for "not frozen" and is
            ' never written back. For example, a trait without frozencost gives 0, and the tag
            ' stays absent after the resync.
            FrozenCost = Val(CurTrait.TagItem("frozencost"))

            ' Get the current trait based on item...
            CurBasedOn = CurTrait.TagItem("basedon")

            ' Point to the resync preserved tags and make copies of the data contained in them.
            ' in the character trait immediately.
            HoldTags = New Collection
            For Each TagName In [Lib].ResyncPreservedTags
                ' The collection is keyed by tag name. A Visual Basic Collection rejects a
                ' repeated key, ignoring case, so a name repeated in ResyncPreservedTags would
                ' throw here.
                HoldTags.Add(CurTrait.TagItem(TagName), TagName)
            Next

            ' First look for a direct name and extension match in the library.
            SynclibCounter = [Lib].ItemPositionByNameAndExt(FullName, ItemType, 0)
            ' Positions are 1-based, and 0 means no match. Matching is tried in this order: full
            ' name with extension, BasedOn with extension, BasedOn by name only, and finally full
            ' name by name only.
            If SynclibCounter > 0 Then Found = True

            ' If not found and BasedOn <> "", try matching based on that name.
            If Not Found AndAlso CurBasedOn <> "" Then

                ' First with Name and Ext
                SynclibCounter = [Lib].ItemPositionByNameAndExt(CurBasedOn, ItemType, 0)
                If SynclibCounter > 0 Then
                    WorkPrintAndNotify(Indent(2) & "'" & FullName & "' matched with '" & LibItems(SynclibCounter).FullName & "' (using BasedOn)", Priority.Blue)
                    Found = True
                Else
                    ' As last resort, try name only
                    SynclibCounter = [Lib].ItemPositionByNameOnly(CurBasedOn, ItemType, 0)
                    If SynclibCounter > 0 Then
                        WorkPrintAndNotify(Indent(2) & "'" & FullName & "' matched with '" & LibItems(SynclibCounter).FullName & "' (using BasedOn)", Priority.Blue)
                        Found = True
                    End If
                End If
            End If

            If Not Found Then
                ' If not found and the old trait had no extension, try matching to any library item with the
                ' same name.
                ' First we need to get the position of the current item in the library, using only the name.
                SynclibCounter = [Lib].ItemPositionByNameOnly(FullName, ItemType, 0)
                If SynclibCounter > 0 Then
                    ' We have a match in the library, RegardLess of the extension, if any.
                    ' Were we looking for a result with an extension? If so, this is sort of a smart resync
                    ' and will match using hints from other cats that may or may not have extensions.
                    If LibItems(SynclibCounter).NameExt = "" AndAlso NameExt <> "" Then
                        ' A name-only hit on FullName counts only when the library item has no
                        ' extension and this trait has one. Any other name-only hit leaves the
                        ' trait unsynced.
                        WorkPrintAndNotify(Indent(2) & "'" & FullName & "' matched with '" & LibItems.Item(SynclibCounter).FullName & "'", Priority.Blue)
                        Found = True
                    End If

                End If

            End If


            If Found Then
                ' Did we match or resync this trait with another trait? Did we actually find the trait?
                ' If we match, the SynclibCounter value will be changed to the library's pointer postion for the
                ' matched item.

                ' If it's a no-resync item, don't allow the resync
                If Not CurTrait.TagItem("noresync") = "" Then
                    ' Any non-empty noresync value blocks the resync. Such a trait keeps its data
                    ' and is not added to UnsyncedItems.
                    WorkPrintAndNotify(Indent(2) & "'" & FullName & "' is marked with a NoResync tag. It will *not* be resynced.", Priority.Green)
                Else

                    ' Use Name and Extension in the library if we haven't picked a different Resync scheme
                    ' Use the AllActiveTags property of the current library item to build a list of the
                    ' tags that are to be copied from the library's trait to the syncing character trait.
                    Schemes = LibItems.Item(SynclibCounter)
                    Dim CopyFromLib As Collection = Schemes.AllActiveTags

                    ' Next remove the trigger tags from the list.
                    ' TriggerTags is one of three lists that allow cascading resync schemes to be efficiently included
                    ' in the program. The *TriggerTags* list contains the names of tags that, when encountered in AllActiveTags,
                    ' trigger looping code that searches the library and resyncs the trait everytime a change occurs
                    ' in one of the tags.
                    For Each LibSearchString As String In [Lib].TriggerTags
                        ' Check the string. If it's a formatted string, run it in a loop, adding 1 to the format number
                        ' each pass through. If it's not a formatted string, just check it and remove it if found in
                        ' CopyFromLib.

                        If LibSearchString.Contains("{0}") Then
                            ' Numbered trigger tags are removed counting up from 1, and the loop
                            ' stops at the first missing number. With a pattern "x{0}" and tags
                            ' x1, x2 and x4 present, x1 and x2 are dropped, but x4 is still copied
                            ' from the library.
                            TriggerValue = ""
                            TagCount = 1
                            While True
                                TriggerValue = String.Format(LibSearchString, TagCount)
                                If CopyFromLib.Contains(TriggerValue) Then
                                    CopyFromLib.Remove(TriggerValue)
                                    TagCount += 1
                                Else
                                    Exit While
                                End If
                            End While
                        Else
                            ' A plain name is removed only if present, because Remove on a missing
                            ' key throws.
                            If CopyFromLib.Contains(LibSearchString) Then CopyFromLib.Remove(LibSearchString)
                        End If

                    Next

                    ' Delete non-system tags from the current reference so they don't interfere with
                    ' the resync.
                    CurTrait.ClearTagData()

                    ' Use CopyFromLib to set up a list of tags to copy to the traits being resynced.
                    For Each TagValue In CopyFromLib
                        ' This runs after ClearTagData, so only library tags and the values
                        ' restored below remain on the trait.
                        CurTrait.TagItem(TagValue) = Schemes.TagItem(TagValue)
                    Next

                    ' Copy the library trait's category back to the current item.
                    CurTrait.TagItem("cat") = Schemes.Category

                    ' Now that all of the non-system tags are cleared from the character trait, remove
                    ' all of the system tags as well.
                    CurChar.RemoveSystemTraitTags(CurTrait)

                    ' Replace the Name, Extension, ItemType, Cost, and Level.
                    CurTrait.Name = Name
                    CurTrait.NameExt = NameExt
                    CurTrait.ItemType = ItemType
                    CurTrait.BasePoints = Cost
                    CurTrait.BaseLevel = Level
                    ' Only Stats traits get their current Level and their non-zero frozen values
                    ' back. Other types keep just the restored base values.
                    If CurTrait.ItemType = TraitTypes.Stats Then
                        CurTrait.Level = CurLevel
                        If FrozenLevel <> 0 Then CurTrait.TagItem("frozenlevel") = FrozenLevel
                        If FrozenCost <> 0 Then CurTrait.TagItem("frozencost") = FrozenCost
                    End If

                    ' Copy all resync preserved tags from the character item to the matched library item.
                    ' First we need to create a container to hold the character versions of those traits.
                    ' When the item is located in the library, those items are copied over to the 
                    ' synced character item.
                    ' Because the resync preserved tags may represent system tags, we must copy over the
                    ' charcter item's data showing for each.
                    For Each TagName In [Lib].ResyncPreservedTags
                        ' Check the HoldTags for the TagName. If it's anything but "", it was copied from the
                        ' character item earlier and should be copied back to the current trait.
                        If HoldTags(TagName) <> "" Then
                            ' An empty held value is skipped, so a preserved tag that was blank on
                            ' the trait keeps whatever the library supplied.
                            CurTrait.TagItem(TagName) = HoldTags(TagName)
                        End If
                    Next

                    ' Now check the Insert/Modify tags for the item.
                    For ModeCount = 1 To CurTrait.Mods.Count
                        ' This runs after all tags are settled, so each modifier is handled
                        ' against the final trait.
                        CurChar.ModAddsNewMode(CurTrait.Mods.Item(ModeCount))
                    Next

                    ' Connect any affects links.
                    CurChar.CreateAffectsLinks(CurTrait)

                    ' Since all of the resync styles wipe and rebuild numeric tags and modifiers, it's
                    ' always safe to recalc.
                    CurTrait.Calculate()
                End If

            Else
                ' An unmatched trait is left exactly as it was. Only the report records it.
                WorkPrintAndNotify(Indent(2) & "'" & FullName & "' not found in library.", Priority.Red)

                ' Add the item to the collection of unsynced items so it cna be reported to the player.
                UnsyncedItems.Add(CurTrait)
            End If

            ' Check for new cats.
            CurKey = CurTrait.TagItem("cat")
            ' This runs for every trait, synced or not, using the category as it stands after the
            ' resync.
            CurChar.CheckForNewCats(CurKey, ItemType)

        Next

        ' Set the pointers to Nothing.
        CurChar = Nothing

    End Sub

    ''' <summary>
    ''' Order matters here. Library tables and the body come first, then list 1, then lists 2 to 12,
    ''' then one full recalculation. The unsynced report comes last, so it follows all processing.
    ''' </summary>
    Public Sub ProcessResync(ByVal WorkChar As GCACharacter, ByVal doResync As DialogOptions_Resync)

        ' Purpose: To resynchronize the character's traits to match the current library.

        ' dim non-object variables.
        Dim ListCounter As Integer
        Dim Result As Long
        Dim Schemes As SystemTrait
        Dim Schemelist As SortedSystemTraitCollection
        Dim TL As String
        Dim Pos As Integer
        ' Shared by every ResyncTraitList call so the closing report covers all lists.
        Dim UnsyncedItems As New Collection

        ' Notification.
        WorkPrintAndNotify("Beginning Resynchronize...")

        ' Mark character for recalc.
        WorkChar.DisplayDirty = True

        ' First we need to copy over the various library things
        If doResync.SkillTypes Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Skill Types...")
            WorkChar.InitSkillTypes(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.BasicDamageList Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Basic Damage List...")
            WorkChar.InitBasicDamageList(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.DamageBreaks Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Damage Conversions...")
            WorkChar.InitDamageBreaks(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.Categories Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Categories...")
            WorkChar.InitCats(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.Groups Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Groups...")
            WorkChar.InitGroups(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.BodyParts Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Body...")
            ResyncBody(WorkChar)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.Symbols Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Symbols...")
            WorkChar.InitSymbols(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        If doResync.BonusClasses Then
            WorkPrintAndNotify(Indent(1) & "Resyncing Bonus Classes...")
            WorkChar.InitBonusClasses(True)
            WorkPrintAndNotify(Indent(1) & "... done.")
        End If

        ' Begin the resync.

        ' Handle book 1 separately
        ' Make sure that the character has ALL of the traits that might exist in the library
        ' then resync the attributes as if they were any other book.

        ' TL is a character specific thing, which makes book one's processing different.
        ' Clear the character's TL, if any, and record it's value. It'll be restored after 
        ' the resync process is complete.
        If doResync(1) Then

            ' Resync each category of traits. In the first loop, set the system up so all
            ' needed category items are present in the candidate list.

            ' Start working the list.
            WorkPrintAndNotify(Indent(1) & "Resyncing Attributes...")
            WorkPrintAndNotify(Indent(1) & "Resyncing " & ReturnLongListName(1) & "...")

            ' First we need to clear the TL value so the default # of attributes get added.
            Pos = 0
            TL = ""
            Pos = WorkChar.ItemPositionByNameAndExt("Tech Level", 1, 0)
            If Pos > 0 Then TL = WorkChar.Items.Item(Pos).TagItem("basevalue")

            ' Make sure all scheme items are populated.
            WorkPrintAndNotify(Indent(2) & "Ensuring existence of book " & ReturnLongListName(1) & "...")
            ' Every library item of list 1 is added before the resync, so the character has an
            ' entry for each. The name passed is the list number prefixed to FullName.
            Schemelist = WorkChar.Library.ItemsByType(1)
            For TempCounter As Integer = 1 To Schemelist.Count
                Schemes = Schemelist.Item(TempCounter)

                ' The next line actually adds traits to the character to make sure all of the attributes are
                ' on hand.
                Result = WorkChar.AddItemFromSystem(CStr(1) & Schemes.FullName, "", True, True, False)
            Next
            WorkPrintAndNotify(Indent(2) & "... done.")

            ' Now we can sync the list with confidence.
            ResyncTraitList(WorkChar, 1, UnsyncedItems)

            ' Put the original TL value back.
            If TL = "" Then TL = WorkChar.Campaign.BaseTL
            Pos = WorkChar.ItemPositionByNameAndExt("Tech Level", 1, 0)
            ' The Tech Level base value is set from the saved TL, or Campaign.BaseTL when none was
            ' saved. A numeric value such as "8" leaves WorkChar.TL empty, and a non-numeric one is
            ' stored in WorkChar.TL as it stands.
            If Pos > 0 Then
                ' We found the trait. Store back to the character's Basevalue
                WorkChar.Items.Item(Pos).TagItem("basevalue") = TL

                ' Make sure the TL value in the character collection is held.
                If IsNumeric(TL) Then
                    WorkChar.TL = ""
                Else
                    WorkChar.TL = TL
                End If

                ' Calculating the TechLevel item will pick up the new TL value.
                WorkChar.Items(Pos).Calculate()
            End If
            WorkPrintAndNotify(Indent(1) & "... done.")

        End If

        ' Everything else resyncs in the same way.
        For ListCounter = 2 To 12

            ' See if there are any more lists to process.
            If doResync(ListCounter) Then

                WorkPrintAndNotify(Indent(1) & "Resyncing " & ReturnLongListName(ListCounter) & "...")
                ResyncTraitList(WorkChar, ListCounter, UnsyncedItems)
                WorkPrintAndNotify(Indent(1) & "... done.")

            End If
        Next ' ListCounter - go to the next trait type.

        WorkPrintAndNotify("... Resynchronize complete")

        ' Finally recalculate the character to straighten out anything that changed
        ' with the Defaults/BasedOnmatches or other forces.
        WorkPrintAndNotify("Recalculating...")
        ' Runs once after all lists, so values that depend on traits in other lists settle.
        WorkChar.RecalculateAll(True, True)

        WorkPrintAndNotify("... done.")

        ' Notify the player of unsynced items (Lefties).
        If UnsyncedItems.Count > 0 Then
            WorkPrintAndNotify("")
            ' Items are listed after recalculation, using their TL-prefixed names.
            WorkPrintAndNotify("Resynchronize did not find the following items in the library, so they were not resynced:", Priority.Red)
            For Each ResultTrait As GCATrait In UnsyncedItems
                WorkPrintAndNotify(Indent(1) & ResultTrait.FullNameTLPrefixed, Priority.Red)
            Next

        End If

    End Sub

#End Region

#Region "Copy traits to clipboard"

    ''' <summary>
    ''' The clipboard is cleared first, so every early exit (empty selection, Cancel, nothing
    ''' eligible) leaves it empty. Windows Forms clipboard calls need an STA thread. Selected traits
    ''' carrying locked, owned or keep are refused with a notice, and traits sharing a CollectionKey
    ''' are added once.
    ''' </summary>
    Public Sub CopySelectedTraitsToClipboard(ByVal SelectedTraits As SortedTraitCollection)

        ' Purpose: Copy selected traits to the clipboard for paste
        ' into another character.

        Dim CopyChildren As Boolean
        Dim XMLString As String
        Dim Traits As New SortedTraitCollection
        Dim DoAsk As Boolean
        Dim ResultTrait As GCATrait


        ' Copy all selected traits to the clipboard.
        ' Start by clearing the clipboard.
        Clipboard.Clear()

        ' Next, check that there are actually selected traits to copy.
        If SelectedTraits.Count <= 0 Then Exit Sub

        CopyChildren = False
        ' DoAsk records that the children question has been answered. It is asked at most once per
        ' call, and the answer applies to every later parent.
        DoAsk = False

        ' Because the new program supports user inserted traits, there's a chance that multiple selected
        ' traits have the same base name and extension.
        ' Because the data for both items is identical, it is assumed that if the name is identical
        ' the two items represent the same simple trait and only one of them is added to the
        ' collection of copied traits.
        ' We do this by adding the items to the new collection one by one, checking first to see
        ' that the candidate item being added is not already present in the collection.

        ' Next, the user should be offered the option of copying with children when selecting individual
        ' traits to copy. Skill/Spells with children have additional entries in the list that represent 
        ' other instances and are perfectly formed traits. Containers of Contents also have children that
        ' can be selected.
        ' In either case, the selection process needs to provide an option to copy with or without the children
        ' of the selected trait. If "yes" then all children (and any of their children, recursively)
        ' should be copied to the paste collection automatically. If"no" then only the selected trait
        ' is copied to the paste collection.
        ' Because it's possible to select many children individually, it's also possible that the parent
        ' is selected BUT the user says "Do NOT copy children". This situation must be handled right
        ' and never produce an error condition or have the child traits duplicated in the paste.

        ' Processing begins be checking each trait item in the collection of traits to be copied.
        ' it can either exist by itself, or have children.

        For Each ResultTrait In SelectedTraits

            ' Check to see that the trait is not locked.
            If ResultTrait.TagItem("locked") = "" Then

                ' Next check to see that the trait is not owned or part of a Meta/Template (including alternate forms).
                If ResultTrait.TagItem("owned") = "" Then

                    ' Next check to see that the trait system flags are clear.
                    If ResultTrait.TagItem("keep") = "" Then

                        ' The trait meets all of the rules above and is a candidate to copy values.
                        ' See if it's already present in the Traits collection before adding it.
                        If Traits.Contains(ResultTrait.CollectionKey) Then
                        Else
                            ' Not present, so add it.
                            Traits.Add(ResultTrait)

                            ' Next we need to deal with children, if any.
                            If ResultTrait.Children.Count > 0 Then
                                ' It has children. Ask the user, unless we already asked.
                                If Not DoAsk Then

                                    ' Shown only when a trait with children gets this far, so a
                                    ' selection without children never prompts.
                                    Select Case MsgBox("Some of the items you're copying have child items. Do you want to copy the children also?", _
                                        Constants.vbQuestion + Constants.vbYesNoCancel, "Copy Children")

                                        Case Is = Microsoft.VisualBasic.MsgBoxResult.Yes
                                            CopyChildren = True
                                            DoAsk = True

                                        Case Is = Microsoft.VisualBasic.MsgBoxResult.No
                                            ' With No, children that were themselves selected are
                                            ' still copied on their own pass through the loop.
                                            ' Only unselected children are left out.
                                            CopyChildren = False
                                            DoAsk = True

                                        Case Is = Microsoft.VisualBasic.MsgBoxResult.Cancel
                                            ' Cancel abandons the whole copy, and any traits
                                            ' gathered so far are discarded.
                                            Exit Sub
                                    End Select

                                End If

                                ' See if we need to copy the children.
                                If CopyChildren Then

                                    ' Add all children also.
                                    CopySelectedTraitChildren(ResultTrait, Traits)
                                End If
                            End If
                        End If
                    Else
                        ' Can't copy owned traits.
                        Notify("Trait '" & ResultTrait.FullName & "' is part of a template or meta-trait and can't be copied.")
                    End If
                Else
                    ' Can't copy owned traits.
                    Notify("Trait '" & ResultTrait.FullName & "' is part of a template or meta-trait and can't be copied.")
                End If
            Else
                ' Can't copy locked items.
                Notify("Trait '" & ResultTrait.FullName & "' is locked and can't be copied.")
            End If
        Next

        ' If the list is empty, exit the sub.
        If Traits.Count <= 0 Then Exit Sub

        ' Use XMLWriteTraits to turn the traits in the Traits collcetion
        ' into an XML String. Send the string to the clipboard.
        XMLString = XMLWriteTraits(Traits)
        Clipboard.SetText(XMLString)

    End Sub

    ''' <summary>
    ''' Adds descendants depth first. The Contains check stops a trait from being added twice,
    ''' whether it was selected directly or reached through another parent.
    ''' </summary>
    Private Sub CopySelectedTraitChildren(ByVal curParent As GCATrait, ByVal Traits As SortedTraitCollection)

        ' Purpose: Insert child items of the selected trait.

        Dim ResultTrait As GCATrait

        ' Make sure there are children to copy.
        If curParent.Children Is Nothing Then Exit Sub

        ' Traverse the children and add them...
        For Each ResultTrait In curParent.Children

            ' Check to see if the resulttrait is already in the collection before adding.
            If Traits.Contains(ResultTrait.CollectionKey) Then
            Else
                ' No, so add it.
                Traits.Add(ResultTrait)

                ' Recurse
                CopySelectedTraitChildren(ResultTrait, Traits)
            End If
        Next

    End Sub

#End Region

#Region "Copy modifiers to clipboard"

    Public Sub CopyModifiersFromSelectedTraitsToClipboard(ByVal SelectedTraits As SortedTraitCollection)

        ' Purpose: Copy all modifiers from selected traits
        ' to an XML string.

        Dim XMLString As String

        ' Copy all selected traits to the clipboard.
        ' Start by clearing the clipboard.
        Clipboard.Clear()

        ' Next, check that there are actually selected traits to copy.
        If SelectedTraits.Count <= 0 Then Exit Sub

        ' Each selected trait in turn. If modifiers exist, copy them via an XML writer
        ' into a stringbuilder. Then send the string to the clipboard.
        XMLString = XMLWriteMods(SelectedTraits)
        ' XMLWriteMods returns "" when no selected trait has modifiers, which leaves the clipboard
        ' empty.
        If XMLString = "" Then Exit Sub

        ' Finally, push the string to the clipboard.
        Clipboard.SetText(XMLString)

    End Sub

#End Region

#Region "Paste support functions"

    ''' <summary>
    ''' Output groups traits by ItemType in list order 1 to 12, whatever the selection order was.
    ''' </summary>
    Public Function XMLWriteTraits(ByVal Traits As SortedTraitCollection) As String

        ' Purpose: Create an XML string from the entries in a trait collection.

        Dim NewTraits As TraitsByTypeCollection
        Dim CurTraits As SortedTraitCollection
        Dim CurTrait As GCATrait

        ' Make sure there are traits to copy.
        If Traits.Count <= 0 Then Return ""

        ' Create a collection of collections to hold twelve divisions of traits.
        NewTraits = New TraitsByTypeCollection
        ' Keys "k1" to "k12" are added in order, so position n holds list n.
        For ListCounter As Integer = 1 To 12
            CurTraits = New SortedTraitCollection
            NewTraits.Add(CurTraits, "k" & ListCounter)
        Next

        ' Now split the selected items into sub-collections based on type.
        For Each CurTrait In Traits
            ' Lookup is by integer position, so ItemType must lie within 1 to 12.
            CurTraits = NewTraits.Item(CurTrait.ItemType)
            CurTraits.Add(CurTrait)
        Next

        ' Now write each of the sub-collections into an XML string.
        ' Start a new xml buffer for the writing process.
        Dim buffer As New StringBuilder(512)
        Dim xmlset As New XmlWriterSettings
        xmlset.Indent = True
        ' Fragment conformance means no XML declaration is written ahead of the traits element.
        xmlset.ConformanceLevel = ConformanceLevel.Fragment

        ' Create a writer to dump the contents of the selected items to the stream
        ' Note: This has to made a disposable object for safety.
        Using writer As XmlWriter = XmlWriter.Create(buffer, xmlset)

            ' Start the traits node.
            writer.WriteStartElement("traits")

            ' We process each list in turn, starting with 1 all the way to however
            ' many lists we currently have. We do this to avoid the fact that if we
            ' use a For Each loop to step through the collection way may not get the
            ' items written in the same order we add them.
            For ListCounter As Integer = 1 To 12

                ' Point to the proper list.
                CurTraits = NewTraits.Item(ListCounter)

                ' If the collection is empty, skip it.
                If CurTraits.Count > 0 Then

                    ' CurTraits now points to the next series of Skills/Spells/Etc from the collection.
                    ' Make the current base list name the node to write.
                    writer.WriteStartElement(ReturnListNameNew(ListCounter).ToLower)
                    ' count is the number of traits in this list element; three skills give
                    ' count="3".
                    writer.WriteAttributeString("count", CurTraits.Count.ToString)

                    ' CurTraits point to a collection of items from the same list.
                    For Each CurTrait In CurTraits

                        ' Add the trait's XML to the writer.
                        CurTrait.XMLWrite(writer)
                    Next

                    ' Final close for the list name.
                    writer.WriteEndElement()

                End If

            Next

            ' The buffer is read only after End Using, once the writer has been disposed and has
            ' flushed all output into it.
            writer.WriteEndElement()
        End Using

        ' Done. Work the buffer into a string for transport.
        Return buffer.ToString

    End Function

    Public Function XMLWriteMods(ByVal Traits As SortedTraitCollection) As String

        ' Purpose: Create an XML string containing all the mods for the traits in the collection.

        Dim CurTrait As GCATrait
        Dim ModCounter As Integer

        ' Make sure that there are traits to copy mods from.
        If Traits.Count <= 0 Then Return ""

        ' Create a new string buffer to transport the data.
        Dim buffer As New StringBuilder(512)
        Dim xmlset As New XmlWriterSettings
        xmlset.Indent = True
        ' Fragment is required here because each trait with modifiers yields its own top-level
        ' modifiers element, with no common root.
        xmlset.ConformanceLevel = ConformanceLevel.Fragment

        ' Create a writer to dump the mods to the stream
        ' Note: This has to made a disposable object for safety.
        Using writer As XmlWriter = XmlWriter.Create(buffer, xmlset)

            For Each CurTrait In Traits

                ' If the trait has modifiers...
                If CurTrait.Mods.Count > 0 Then
                    ' The element carries no reference to its trait. Two traits with 2 and 1
                    ' modifiers yield two sibling modifiers elements holding 2 and 1 children.
                    writer.WriteStartElement("modifiers")
                    ' Add each mods's XML to the writer
                    For ModCounter = 1 To CurTrait.Mods.Count
                        CurTrait.Mods(ModCounter).XMLWrite(writer)
                    Next
                    writer.WriteEndElement()
                End If

            Next

        End Using

        ' Work the buffer into a string for transport.
        Return buffer.ToString

    End Function

#End Region

End Module
