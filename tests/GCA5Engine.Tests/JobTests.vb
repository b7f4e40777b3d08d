Imports Xunit
Imports GCA5Engine

''' <summary>
''' One test a job of the engine, on the shipped default library.
''' </summary>
<Collection("Engine")>
Public Class JobTests
    <Fact>
    Public Sub LibraryLoadsAndListsTraitsByType()
        ' Loads the shipped default library. An ErrorState of 0 counts as a clean load. The checks
        ' below then sample its skills, its stats, every other listed trait type and one named
        ' modifier.
        Dim L As GCALibrary = Sys().AddLibrary(Folder & "libraries\default.gds")
        Assert.Equal(0, L.ErrorState)
        Assert.Contains("Bow", L.ItemsByType(TraitTypes.Skills).Cast(Of SystemTrait).Select(Function(t) t.Name))
        Assert.Contains("Dodge", L.ItemsByType(TraitTypes.Stats).Cast(Of SystemTrait).Select(Function(t) t.Name))
        ' Each of these types must have at least one entry. The type name is passed as the failure
        ' message, so an empty type is named in the result.
        For Each Type As TraitTypes In {TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads, TraitTypes.Quirks, TraitTypes.Spells, TraitTypes.Equipment, TraitTypes.Packages}
            Assert.True(L.ItemsByType(Type).Count > 0, Type.ToString)
        Next
        Assert.NotNull(L.GetModifier("Extended from Enhancements"))
    End Sub

    <Fact>
    Public Sub LibraryLoadsNoLinesOfAnIfInsideAFalseIfAndLoadsDespiteAChecksumFileWithoutSizes()
        ' The outer #IF is false because the loaded book is not none.gdf. The nested #IF would be
        ' true on its own, since basic.gdf is loaded. The nested lines must still be skipped, and
        ' the outer #ELSE branch must load.
        IO.File.WriteAllText(Folder & "books\nestedif.gdf", "Version=3" & vbCrLf & "[ADVANTAGES]" & vbCrLf &
            "#IF bookloaded = ""none.gdf""" & vbCrLf & "#IF bookloaded = ""basic.gdf""" & vbCrLf & "Inner, 5" & vbCrLf & "#ENDIF" & vbCrLf &
            "#ELSE" & vbCrLf & "Outer Else, 5" & vbCrLf & "#ENDIF" & vbCrLf)
        IO.File.WriteAllText(Folder & "libraries\nestedif.gds", "files(""%app%\books\basic.gdf"", ""%app%\books\nestedif.gdf"")")
        ' Loaded without the fast-load path, so the text parser and its #IF handling read the data
        ' files.
        Dim L As GCALibrary = Sys().AddLibrary_NoFastLoad(Folder & "libraries\nestedif.gds")
        ' Position 0 means not found. Inner is absent despite its own true condition, while Outer
        ' Else from the #ELSE branch is present.
        Assert.Equal(0, L.ItemPositionByNameAndExt("Inner", TraitTypes.Ads, 0))
        Assert.NotEqual(0, L.ItemPositionByNameAndExt("Outer Else", TraitTypes.Ads, 0))

        ' A checksum file written while the index and fast files were missing has empty sizes.
        Dim File As String = Folder & "libraries\nosizes.gds"
        IO.File.WriteAllText(File, "files(""%app%\books\basic.gdf"")")
        ' A .fstcrc is written beside the library with every size entry empty. Loading must still
        ' succeed and find Bow from basic.gdf rather than fail on the blank values.
        IO.File.WriteAllText(File & ".fstcrc", "hashes(x)" & vbCrLf & "sizes(1)" & vbCrLf & "indexhash()" & vbCrLf & "indexsize()" & vbCrLf & "fasthash()" & vbCrLf & "fastsize()")
        Assert.NotEqual(0, Sys().AddLibrary(File).ItemPositionByNameAndExt("Bow", TraitTypes.Skills, 0))
    End Sub

    <Fact>
    Public Sub TransformSwitchesItsTraits()
        Dim C As GCACharacter = NewChar()
        Dim Vision As GCATrait = Add(C, "Night Vision", TraitTypes.Ads)
        Dim Alert As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        ' Night Vision belongs to the Wolf transform and Alertness to Human. After switching to
        ' Wolf and calculating, only the trait of the other transform gets a non-empty inactive
        ' tag.
        C.Transforms.CreateTransform("Wolf").AddItem(Vision)
        C.Transforms.CreateTransform("Human").AddItem(Alert)
        C.CurrentTransform = "Wolf"
        C.Calculate()
        Assert.Equal("", Vision.TagItem("inactive"))
        Assert.NotEqual("", Alert.TagItem("inactive"))
    End Sub

    <Fact>
    Public Sub SavedCharacterLoadsBackUnchanged()
        ' The character touches many saved parts: a raised stat, a leveled and modified advantage,
        ' equipment, a raised skill, a transform, a campaign log entry, a custom tag and a group.
        ' One save and reopen then covers all of them.
        Dim C As GCACharacter = NewChar()
        Trait(C, "DX", TraitTypes.Stats).Increment()
        Dim Alert As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        Alert.Increment()
        C.AddModFromSystem(C.Library.GetModifier("Extended from Enhancements").SysCollectionKey, Alert)
        Add(C, "Short Blade", TraitTypes.Equipment)
        Add(C, "Shortsword", TraitTypes.Skills).Increment()
        C.Transforms.CreateTransform("Wolf").AddItem(Alert)
        C.Campaign.Log.Add(New LogEntry With {.Caption = "Session 1", .CharPoints = 10})
        C.TagItem("player") = "Ann"
        C.Groups.NewGroup("Favorites").Add(New RefItem With {.Name = "Bow", .ItemType = TraitTypes.Skills})
        ' Recalculated before saving, so the levels, points and scores compared after reopening
        ' are current values.
        C.RecalculateAll()
        Dim File As String = Folder & "saved.gca5"
        C.FileWriteGCA5(File)

        ' Opening the file makes the read-back character current. NotSame confirms it is a new
        ' object and not C reused.
        Sys().FileOpen(New Collection From {File})
        Dim R As GCACharacter = Sys().CurChar
        Assert.NotSame(C, R)
        Assert.Equal(C.Items.Count, R.Items.Count)
        ' Each trait is matched by full name and type in the reopened character, and its level,
        ' points and score must be equal.
        For Each T As GCATrait In C.Items
            Dim T2 As GCATrait = Trait(R, T.FullName, T.ItemType)
            Assert.NotNull(T2)
            Assert.Equal(T.Level, T2.Level)
            Assert.Equal(T.Points, T2.Points)
            Assert.Equal(T.Score, T2.Score)
        Next
        Assert.Equal(1, Trait(R, "Alertness", TraitTypes.Ads).Mods.Count)
        Assert.Equal(C.TotalPoints, R.TotalPoints)
        Assert.True(R.Transforms.Contains("Wolf"))
        ' The entry at index Count is the one checked. It must come back with the caption and
        ' points that were added.
        Dim Entry As LogEntry = R.Campaign.Log(R.Campaign.Log.Count)
        Assert.Equal("Session 1 10", Entry.Caption & " " & Entry.CharPoints)
        Assert.Equal("Ann", R.TagItem("player"))
        Assert.True(R.Groups("Favorites").ContainsByNameAndExtAndType("Bow", "", TraitTypes.Skills))
    End Sub

    <Fact>
    Public Sub CharacterWithoutGroupsKeepsItsCategories()
        Dim C As GCACharacter = NewChar()
        Dim File As String = Folder & "nogroups.gca5"
        C.FileWriteGCA5(File)
        Sys().FileOpen(New Collection From {File})
        ' Guards the comparison: with no categories, the equal counts below would pass trivially.
        Assert.NotEqual(0, C.Cats.Count)
        Assert.Equal(C.Cats.Count, Sys().CurChar.Cats.Count)
    End Sub

    <Fact>
    Public Sub PartyFileOpensItsCharactersReadOnly()
        Dim C As GCACharacter = NewChar()
        ' The member is saved under its FileName so the party file written next can refer to it.
        C.FileName = Folder & "member.gca5"
        C.FileWriteGCA5(C.FileName)
        Sys().WriteGCA5PartyFile(Folder & "party.gca5party", Nothing)
        ' The extra arguments make the party open read-only. The loaded member has the same item
        ' count but an empty FileName, so it is not tied to member.gca5.
        Sys().FileOpen(New Collection From {Folder & "party.gca5party"}, False, True)
        Assert.NotSame(C, Sys().CurChar)
        Assert.Equal(C.Items.Count, Sys().CurChar.Items.Count)
        Assert.Equal("", Sys().CurChar.FileName)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedToPrefsAndReadBack()
        Dim File As String = Sys().AppDataFolder & "test.prefs"
        ' Deleted first so values left by an earlier run cannot satisfy the reads below.
        IO.File.Delete(File)
        Dim Saved As New ConfigEngine With {.RuleOf = 17, .AutoAddNeeds = True, .DefaultPlayerName = "Ann"}
        Dim Prefs As New SettingsManager(File)
        ' The values are written through one SettingsManager and read through a second one on the
        ' same file. The check therefore covers what reached the file, not what one instance holds
        ' in memory.
        Saved.SaveSettings("EngineConfig", Prefs)
        Prefs.Save()

        Dim Read As New ConfigEngine
        Dim Prefs2 As New SettingsManager(File)
        Read.ReadSettings("EngineConfig", Prefs2)
        Assert.Equal(17, Read.RuleOf)
        Assert.True(Read.AutoAddNeeds)
        Assert.Equal("Ann", Read.DefaultPlayerName)
    End Sub

    <Fact>
    Public Sub SheetListFlagsAreSavedWhole()
        Dim Options As New SheetOptionsManager("Test", "flags.prefs", Sys().AppDataFolder)
        ' The flag sets bit 31 and bit 0. A value stored in fewer bits, or read back as a signed
        ' 32-bit number, would not compare equal.
        Dim Flags As ULong = &H80000001UL
        Options.FileSetListFlag("Columns", Flags)
        Assert.Equal(Flags, Options.FileGetListFlag("Columns"))
    End Sub

    <Fact>
    Public Sub ResyncKeepsTheTechLevelSetInCampaignSettings()
        Dim C As GCACharacter = NewChar()
        ' As the campaign settings dialog sets a TL of 7.
        C.Campaign.BaseTL = "7"
        ' Both the campaign base TL and the Tech Level stat are 7 before a resync of stats only.
        ' C.TL must still read "7" afterwards.
        Trait(C, "Tech Level", TraitTypes.Stats).SetScoreTo(7)
        Dim Options As New DialogOptions_Resync
        Options(TraitTypes.Stats) = True
        ProcessResync(C, Options)
        Assert.Equal("7", C.TL)
    End Sub

    <Fact>
    Public Sub SavingTraitsToADataFileWritesOneUserItemsBlockAList()
        Dim C As GCACharacter = NewChar()
        Dim Alert As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        Dim Frail As GCATrait = Add(C, "Frail", TraitTypes.Disads)
        Dim File As String = Folder & "user.gdf"
        ' The file already has an ADVANTAGES section without a user block and a DISADVANTAGES
        ' section with one. Writing one advantage and one disadvantage must leave exactly two
        ' <User Items> lines, one per section.
        IO.File.WriteAllLines(File, {"[ADVANTAGES]", "Old Advantage", "[DISADVANTAGES]", "<User Items>", "Old Disadvantage"})
        WriteTraitsToGDF(File, New Collection From {Alert, Frail})
        Assert.Equal(2, IO.File.ReadAllLines(File).Count(Function(Line) Line = "<User Items>"))
    End Sub

    <Fact>
    Public Sub SavedCharacterWithARepeatedTransformOrLoadoutKeepsItsNameAndTheRest()
        Dim C As GCACharacter = NewChar()
        C.Name = "Ann"
        C.Transforms.CreateTransform("Wolf").AddItem(Add(C, "Alertness", TraitTypes.Ads))
        C.Transforms.CreateTransform("Bear")
        C.LoadOuts.CreateLoadout("Combat")
        C.LoadOuts.CreateLoadout("Travel")
        Dim File As String = Folder & "repeated.gca5"
        C.FileWriteGCA5(File)
        ' The first transform and loadout are listed twice.
        Dim X As String = IO.File.ReadAllText(File)
        For Each Block As String In {"transform", "loadout"}
            Dim i As Integer = X.IndexOf("<" & Block & ">")
            ' Block.Length + 3 covers "</" and ">", so j lands just past the closing tag. For
            ' transform that is 9 + 3 = 12 characters, the length of "</transform>". The text from
            ' the opening tag up to j is then inserted right after it, repeating the first block.
            Dim j As Integer = X.IndexOf("</" & Block & ">") + Block.Length + 3
            X = X.Insert(j, X.Substring(i, j - i))
        Next
        IO.File.WriteAllText(File, X)
        ' The repeated transform and loadout must not stop the load. The name, the later Bear
        ' transform and the Travel loadout all still come back.
        Sys().FileOpen(New Collection From {File})
        Dim R As GCACharacter = Sys().CurChar
        Assert.Equal("Ann", R.Name)
        Assert.True(R.Transforms.Contains("Bear"))
        Assert.True(R.LoadOuts.Contains("Travel"))
    End Sub
End Class
