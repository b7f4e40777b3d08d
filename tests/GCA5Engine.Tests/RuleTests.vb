Imports Xunit
Imports GCA5Engine

''' <summary>
''' The rules the jobs rest on: costs and levels, defaults, modifiers, bonuses and needs.
''' </summary>
<Collection("Engine")>
Public Class RuleTests
    <Fact>
    Public Sub StatCostsFollowTheUpAndDownTablesAndDerivedStatsFollowTheirFormulas()
        Dim C As GCACharacter = NewChar()
        Dim ST As GCATrait = Trait(C, "ST", TraitTypes.Stats)
        ' Two decrements give an ST score of 8 for -20 points, 10 points per level. Hit Points
        ' follows ST down to 8.
        ST.Decrement()
        ST.Decrement()
        Assert.Equal(8.0, ST.Score)
        Assert.Equal(-20.0, ST.Points)
        Assert.Equal(8.0, Trait(C, "Hit Points", TraitTypes.Stats).Score)
        Dim Speed As GCATrait = Trait(C, "Basic Speed", TraitTypes.Stats)
        ' Three steps take Basic Speed to 5.75 for 15 points. Each step is therefore 0.25 speed
        ' for 5 points, from a start of 5.0.
        For i As Integer = 1 To 3
            Speed.Increment()
        Next
        Assert.Equal(5.75, Speed.Score)
        Assert.Equal(15.0, Speed.Points)
        ' Basic Move 5 is the whole part of 5.75, and Dodge 8 equals that whole part plus 3.
        Assert.Equal(5.0, Trait(C, "Basic Move", TraitTypes.Stats).Score)
        Assert.Equal(8.0, Trait(C, "Dodge", TraitTypes.Stats).Score)
        ' After a full recalculation, the thrust and swing damage for this ST read 1d-3 and 1d-2.
        C.RecalculateAll()
        Assert.Equal("1d-3", C.BaseTH)
        Assert.Equal("1d-2", C.BaseSW)
        ' Short Blade has two damage modes, the second named Thrust. Both compute 1d-2 for this
        ' character.
        Dim Blade As GCATrait = Add(C, "Short Blade", TraitTypes.Equipment)
        Assert.Equal(2, Blade.DamageModesCount())
        Assert.Equal("Thrust", Blade.DamageModeName(2))
        Assert.Equal("1d-2", Blade.DamageModeTagItem(1, "chardamage"))
        Assert.Equal("1d-2", Blade.DamageModeTagItem(2, "chardamage"))
    End Sub

    <Fact>
    Public Sub LibraryTraitTagsGiveEquipmentWeightAndSpellType()
        ' As the fast load reads a library's traits back.
        Dim Gear As New SystemTrait With {.ItemType = TraitTypes.Equipment}
        ' A bare SystemTrait gets its tags from text, as on a fast load. The weight it displays
        ' comes from baseweight alone.
        Gear.NewTagList("basecost(10), baseweight(2)")
        Assert.Equal("2", Gear.ListDisplayWeight)
        Dim Spell As New SystemTrait With {.ItemType = TraitTypes.Spells}
        ' A spell whose tags give no type is expected to read back with the type IQ/H.
        Spell.NewTagList("points(1)")
        Assert.Equal("IQ/H", Spell.TagItem("type"))
    End Sub

    <Fact>
    Public Sub NewCharacterBuysNoAttributeLevelsAndMinScoreStopsLowering()
        Dim C As GCACharacter = NewChar()
        ' On a new character every stat is at level 0 and the total is 0 points, so nothing is
        ' bought by default.
        For Each T As GCATrait In C.ItemsByType(TraitTypes.Stats)
            Assert.True(T.Level = 0, T.Name & " starts at level " & T.Level)
        Next
        Assert.Equal(0.0, C.TotalPoints)
        Dim HT As GCATrait = Trait(C, "HT", TraitTypes.Stats)
        ' Ten decrements are more than HT allows: the score stops at 1, and Fatigue Points follows
        ' it to 1.
        For i As Integer = 1 To 10
            HT.Decrement()
        Next
        Assert.Equal(1.0, HT.Score)
        Assert.Equal(1.0, Trait(C, "Fatigue Points", TraitTypes.Stats).Score)
    End Sub

    <Fact>
    Public Sub LeveledTraitsCostTheirLevelAndStopAtUpto()
        Dim C As GCACharacter = NewChar()
        Dim Sturdy As GCATrait = Add(C, "Sturdy", TraitTypes.Ads)
        ' Four increments stop at level 3 for 9 points, 3 points per level. The increments past
        ' the top level are refused.
        For i As Integer = 1 To 4
            Sturdy.Increment()
        Next
        Assert.Equal(3, Sturdy.Level)
        Assert.Equal(9.0, Sturdy.Points)
        Dim Frail As GCATrait = Add(C, "Frail", TraitTypes.Disads)
        ' One increment makes Frail cost -6. Hit Points then reads 11 with both Sturdy and Frail
        ' in effect.
        Frail.Increment()
        Assert.Equal(-6.0, Frail.Points)
        Assert.Equal(11.0, Trait(C, "Hit Points", TraitTypes.Stats).Score)
    End Sub

    <Fact>
    Public Sub SkillLevelsComeFromPointsAndTheSkillType()
        Dim C As GCACharacter = NewChar()
        Dim Bow As GCATrait = Add(C, "Bow", TraitTypes.Skills)
        Dim Seen As New List(Of String)
        ' Each pair is recorded before its increment. The level rises by one for each doubling of
        ' points from 1 to 8, then by one for the next 4 points (8 to 12).
        For i As Integer = 1 To 5
            Seen.Add(Bow.Points & ":" & Bow.Level)
            Bow.Increment()
        Next
        Assert.Equal({"1:9", "2:10", "4:11", "8:12", "12:13"}, Seen)
        ' As added, Brawling comes out at level 10 and Alchemy at 7, against Bow's 9. The skill
        ' type therefore sets the level that the starting points buy.
        Assert.Equal(10, Add(C, "Brawling", TraitTypes.Skills).Level)
        Assert.Equal(7, Add(C, "Alchemy", TraitTypes.Skills).Level)
        ' One DX level lifts Bow, now past 12 points, to 15.
        Trait(C, "DX", TraitTypes.Stats).Increment()
        Assert.Equal(15, Bow.Level)
    End Sub

    <Fact>
    Public Sub UnboughtSkillsUseTheirBestDefault()
        Dim C As GCACharacter = NewChar()
        ' Decremented to 0 points, Shortsword falls back to a default of level 5.
        Dim Sword As GCATrait = Add(C, "Shortsword", TraitTypes.Skills)
        Sword.Decrement()
        Assert.Equal(0.0, Sword.Points)
        Assert.Equal(5, Sword.Level)
        Dim Knife As GCATrait = Add(C, "Knife", TraitTypes.Skills)
        Knife.Increment()
        Knife.Increment()
        Assert.Equal(12, Knife.Level)
        ' With Knife at 12, recalculation gives Shortsword a better default of 8, four below
        ' Knife. Its deffrom tag names Knife as the source.
        C.RecalculateAll()
        Assert.Equal(8, Sword.Level)
        Assert.Contains("Knife", Sword.TagItem("deffrom"))
        ' Survival is set to 0 points. After two Perception levels and a recalculation it comes to
        ' 7.
        Dim Survival As GCATrait = Add(C, "Survival", TraitTypes.Skills)
        Survival.Decrement()
        Trait(C, "Perception", TraitTypes.Stats).Increment()
        Trait(C, "Perception", TraitTypes.Stats).Increment()
        C.RecalculateAll()
        Assert.Equal(7, Survival.Level)
    End Sub

    <Fact>
    Public Sub ModifiersChangeCostsByPercentLevelAndCostFactor()
        Dim C As GCACharacter = NewChar()
        Dim L As GCALibrary = C.Library
        Dim Vision As GCATrait = Add(C, "Night Vision", TraitTypes.Ads)
        ' Night Vision with one enhancement and one limitation comes to 6 points.
        C.AddModFromSystem(L.GetModifier("Extended from Enhancements").SysCollectionKey, Vision)
        C.AddModFromSystem(L.GetModifier("Noisy from Limitations").SysCollectionKey, Vision)
        Vision.Calculate()
        Assert.Equal(6.0, Vision.Points)
        Dim Tough As GCATrait = Add(C, "Tough Skin", TraitTypes.Ads)
        Tough.Increment()
        ' The Unreliable limitation's level is set to 3 through its tag. With Tough Skin raised
        ' once, the trait then costs 7 points.
        C.AddModFromSystem(L.GetModifier("Unreliable from Limitations").SysCollectionKey, Tough)
        Tough.Mods(1).TagItem("level") = "3"
        Tough.Calculate()
        Assert.Equal(7.0, Tough.Points)
        ' Short Blade costs 200. The Fine quality modifier acts on the money cost, tripling it to
        ' 600.
        Dim Blade As GCATrait = Add(C, "Short Blade", TraitTypes.Equipment)
        Assert.Equal(200.0, Val(Blade.TagItem("cost")))
        C.AddModFromSystem(L.GetModifier("Fine from Quality").SysCollectionKey, Blade)
        Blade.Calculate()
        Assert.Equal(600.0, Val(Blade.TagItem("cost")))
    End Sub

    <Fact>
    Public Sub BonusesScaleWithTheGiversLevelAndReachSkillsAndProtection()
        Dim C As GCACharacter = NewChar()
        Dim Bow As GCATrait = Add(C, "Bow", TraitTypes.Skills)
        Dim Eye As GCATrait = Add(C, "Keen Eye", TraitTypes.Ads)
        ' Keen Eye raised once lifts Bow from its bought level 9 to 11. Removing Keen Eye further
        ' down brings Bow back to 9, so the bonus goes with its giver.
        Eye.Increment()
        Assert.Equal(11, Bow.Level)
        Dim Tough As GCATrait = Add(C, "Tough Skin", TraitTypes.Ads)
        Tough.Increment()
        ' Worn armor covers its own locations; the skin's DR adds to every one.
        Add(C, "Leather Jacket", TraitTypes.Equipment).TagItem("aa") = "1"
        Add(C, "Helmet", TraitTypes.Equipment).TagItem("aa") = "1"
        ' The loadout of unassigned items with protection gives DR 2 on the uncovered Left Leg,
        ' which comes from the skin alone. It gives 3 on the Torso and 5 on the Skull, where the
        ' armor adds to the skin's DR.
        Dim LO As LoadOut = C.LoadOuts.UnassignedItemsAsLoadoutWithProtection(C)
        Assert.Equal("2", LO.Body("Left Leg").DR)
        Assert.Equal("3", LO.Body("Torso").DR)
        Assert.Equal("5", LO.Body("Skull").DR)
        C.RemoveItem(Eye.CollectionKey)
        Assert.Equal(9, Bow.Level)
    End Sub

    <Fact>
    Public Sub WeaponDamageTakesDiceMultipliersCapsAndScaledAdds()
        Dim C As GCACharacter = NewChar()
        Dim Bow As GCATrait = Add(C, "Short Bow", TraitTypes.Equipment)
        ' The multiplied dice expression is expected to produce a dmg tag of 6.
        Bow.TagItem("damage") = "2dx3+1"
        Bow.Calculate()
        Assert.Equal("6", Bow.TagItem("dmg"))
        ' A cap without dice is no cap.
        Bow.TagItem("damage") = "2d+1"
        ' A maxdam of 3 has no dice, so chardamage stays 2d+1. The tag is removed before the next
        ' case so it cannot affect it.
        Bow.TagItem("maxdam") = "3"
        Bow.Calculate()
        Assert.Equal("2d+1", Bow.TagItem("chardamage"))
        Bow.DeleteTag("maxdam")
        ' Twice 1d-1 is 1.43 dice: 1d+2.
        Dim Giver As GCATrait = Add(C, "Night Vision", TraitTypes.Ads)
        ' The giver's gives text applies x2 to the bow's damage tag. AddBonusesFromOwner registers
        ' the bonus before the damage is recalculated.
        Giver.TagItem("gives") = "x2 to EQ:Short Bow::damage"
        C.AddBonusesFromOwner(Giver)
        Bow.TagItem("damage") = "1d-1"
        Bow.Calculate()
        Assert.Equal("1d+2", Bow.TagItem("chardamage"))
    End Sub

    <Fact>
    Public Sub ScoreSetPastTheTopLevelLeavesTheTraitAsItWas()
        Dim C As GCACharacter = NewChar()
        Dim Sturdy As GCATrait = Add(C, "Sturdy", TraitTypes.Ads)
        Sturdy.Increment()
        Sturdy.Increment()
        ' Sturdy is at its top level of 3 here, since the later decrement leaves 2. SetScoreTo(5)
        ' returns -1 and leaves the level where it was.
        Assert.Equal(-1, Sturdy.SetScoreTo(5))
        Sturdy.Decrement()
        Assert.Equal(2, Sturdy.Level)
    End Sub

    <Fact>
    Public Sub ShieldsKeepTheirArcsInACopiedLoadOutAndALoneDBCountsOnce()
        Dim C As GCACharacter = NewChar()
        Dim L As New LoadOut("Test", C)
        ' Two items given a DB, as shields have; the first is moved to the left arm.
        For Each Name As String In {"Boots", "Helmet"}
            Dim T As GCATrait = Add(C, Name, TraitTypes.Equipment)
            T.TagItem("db") = "1"
            L.Items.Add(T)
            L.ArmorItemsAdd(T)
        Next
        Dim First As GCATrait = L.ShieldItems(1)
        L.ChangeShieldArc(First, "Left Arm")
        Dim Copy As New LoadOut
        ' The arc is stored under the item's CollectionKey and must survive CopyTo into a fresh
        ' loadout.
        L.CopyTo(Copy)
        Assert.Equal("Left Arm", Copy.ShieldArcs(First.CollectionKey))
        ' A worn advantage with a DB and no location adds its DB to the shield DB once.
        Dim Ad As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        Ad.TagItem("db") = "3"
        Dim L2 As New LoadOut("Test 2", C)
        ' An advantage with a DB of 3 and no location, added as armor, must give a ShieldDB of
        ' exactly 3.
        L2.ArmorItemsAdd(Ad)
        Assert.Equal(3, L2.ShieldDB)
    End Sub

    <Fact>
    Public Sub BonusRebuiltFromItsPartsKeepsItsMultiplierAndRetypedWithoutFromIsNoLongerGains()
        Dim C As GCACharacter = NewChar()
        Dim B As New Bonus
        B.Owner = Add(C, "Alertness", TraitTypes.Ads)
        ' The bonus builder rebuilds the text from the parts and parses it back.
        B.CreateBonusFromText("*2 to ST:HT")
        ' The text rebuilt from the parsed parts is parsed again. The *2 multiplier must survive
        ' this as BonusType 2.
        B.ResetBonusPartsFromText(B.TextFromBonusParts())
        Assert.Equal(2, B.BonusType)
        ' Typed over: a gains bonus retyped without a from clause.
        B.ResetBonusPartsFromText("+1 to me from ST:IQ")
        B.ResetBonusPartsFromText("+1 to ST:HT")
        Assert.False(B.IsGains)
        Assert.Equal("ht", B.TargetName)
    End Sub

    <Fact>
    Public Sub NeedsCompareStatsAndSkillsAndTemplatesAddTheirTraits()
        Dim C As GCACharacter = NewChar()
        Dim Still As String = ""
        Dim Tactics As GCATrait = Add(C, "Tactics", TraitTypes.Skills)
        Dim IQ As GCATrait = Trait(C, "IQ", TraitTypes.Stats)
        ' At IQ 11 Tactics' need is met. One IQ level lower it fails, and Still names IQ.
        Assert.Equal(11.0, IQ.Score)
        Assert.True(C.ItemNeedsCheck(Tactics, Still, True))
        IQ.Decrement()
        Assert.False(C.ItemNeedsCheck(Tactics, Still, True))
        Assert.Contains("IQ", Still)
        ' A skill need: Bow comes with Trick Shot at the level it needs.
        Dim Shot As GCATrait = Add(C, "Trick Shot", TraitTypes.Perks)
        ' Bow is looked up rather than added, since it came with Trick Shot. Taking one level off
        ' Bow breaks the need, and Still names Bow.
        Dim Bow As GCATrait = Trait(C, "Bow", TraitTypes.Skills)
        Assert.True(C.ItemNeedsCheck(Shot, Still, True))
        Bow.Decrement()
        Assert.False(C.ItemNeedsCheck(Shot, Still, True))
        Assert.Contains("Bow", Still)
        ' Adding Flame Jet brings in Spark, so the spell's need is met at once.
        Dim Jet As GCATrait = Add(C, "Flame Jet", TraitTypes.Spells)
        Assert.NotNull(Trait(C, "Spark", TraitTypes.Spells))
        Assert.True(C.ItemNeedsCheck(Jet, Still, True))

        ' Adding the Scout package must bring in Alertness, Bow and Survival, each then found by
        ' name.
        Add(C, "Scout", TraitTypes.Packages)
        For Each Name As String In {"Alertness", "Bow", "Survival"}
            Assert.NotNull(C.ItemByNameAndExt(Name, 0, 0))
        Next
    End Sub

    <Fact>
    Public Sub FormulasWithAZeroDivisorGiveZero()
        Dim ST As GCATrait = Trait(NewChar(), "ST", TraitTypes.Stats)
        ' \ is whole-number division, so 7\2 gives 3.
        Assert.Equal(3.0, Solver("7\2", ST))
        ' A whole-number divisor that rounds to 0, and a failing bracket inside a longer formula.
        Assert.Equal(0.0, Solver("7\0.4", ST))
        Assert.Equal(0.0, Solver("2+(1/0)", ST))
    End Sub

    <Fact>
    Public Sub SolverGivesFreshRollsZeroForUnknownFunctionsAndEndsOnAStrayAtSign()
        Dim ST As GCATrait = Trait(NewChar(), "ST", TraitTypes.Stats)
        ' @lastroll must report the newest roll: 1 after the first call and 2 after the second, so
        ' it does not keep an old value.
        Solver("@roll(1, 1)", ST)
        Assert.Equal(1.0, Solver("@lastroll()", ST))
        Solver("@roll(2, 1)", ST)
        Assert.Equal(2.0, Solver("@lastroll()", ST))
        ' An unknown function counts as 0, so @max(1, 5) + @nosuch(3) is 5.
        Assert.Equal(5.0, Solver("@max(1, 5) + @nosuch(3)", ST))
        Dim Result As Double = -1
        ' The stray @ case runs on a background thread with a 30-second Join, so a solver that
        ' never returns fails the test instead of hanging it. The part before the stray sign is
        ' kept, giving 2.
        Dim Solve As New Threading.Thread(Sub() Result = Solver("2 + a@b", ST)) With {.IsBackground = True}
        Solve.Start()
        Assert.True(Solve.Join(30000), "Solver did not finish")
        Assert.Equal(2.0, Result)
    End Sub

    <Fact>
    Public Sub ModuloKeepsFractionsAndGivesZeroForAZeroDivisor()
        Dim ST As GCATrait = Trait(NewChar(), "ST", TraitTypes.Stats)
        ' Modulo keeps fractions: 7.5 mod 2 is 1.5 and 1.75 mod 0.5 is 0.25. A zero divisor gives
        ' 0.
        Assert.Equal(1.0, Solver("@modulo(7, 3)", ST))
        Assert.Equal(1.5, Solver("@modulo(7.5, 2)", ST))
        Assert.Equal(0.25, Solver("@modulo(1.75, 0.5)", ST))
        Assert.Equal(0.0, Solver("@modulo(7, 0)", ST))
    End Sub

    <Fact>
    Public Sub NamedRandomCanGiveItsMaximum()
        Dim ST As GCATrait = Trait(NewChar(), "ST", TraitTypes.Stats)
        Dim ToMax As New List(Of Double), MinToMax As New List(Of Double)
        ' Over 100 draws each, the distinct values must be exactly 1 and 2 for a top of 2, and 5
        ' and 6 for the range 5 to 6. The maximum is therefore reachable.
        For i As Integer = 1 To 100
            ToMax.Add(Solver("@namedrandom(a, 2)", ST))
            MinToMax.Add(Solver("@namedrandom(b, 5, 6)", ST))
        Next
        Assert.Equal({1.0, 2.0}, ToMax.Distinct.OrderBy(Function(V) V))
        Assert.Equal({5.0, 6.0}, MinToMax.Distinct.OrderBy(Function(V) V))
    End Sub

    <Fact>
    Public Sub TemplateAddOrIncreaseRaisesTraitsTheCharacterHasAndOwnsThem()
        Dim C As GCACharacter = NewChar()
        Dim Alert As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        ' The template's addorincrease raises the existing Alertness to level 2 rather than adding
        ' another copy. With owns(yes), the template's pkids tag holds Alertness's IDKey.
        Dim Guide As GCATrait = C.Items("k" & C.CreateNewItem(TraitTypes.Packages, C.Library.ReturnAdTagList("Guide, cost(0), owns(yes), addorincrease(AD:Alertness = 1)")))
        Assert.Equal(2, Alert.Level)
        Assert.Equal(Alert.IDKey.ToString, Guide.TagItem("pkids"))
        ' A locked trait is raised too, not set back to the template's level.
        Dim Keen As GCATrait = Add(C, "Keen Eye", TraitTypes.Ads)
        ' Keen Eye is locked, yet the Warden template still raises it to level 2.
        Keen.TagItem("locked") = "yes"
        C.CreateNewItem(TraitTypes.Packages, C.Library.ReturnAdTagList("Warden, cost(0), addorincrease(AD:Keen Eye = 1)"))
        Assert.Equal(2, Keen.Level)
    End Sub

    <Fact>
    Public Sub TemplateAddModsAndRemoveModsChangeTheirTarget()
        Dim C As GCACharacter = NewChar()
        Dim Alert As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        ' The add text names the modifier group, the modifier and the target. The remove text
        ' names the modifier and the target, and takes the count back to 0.
        C.HandleAddMods(Alert, "Enhancements:Extended to AD:Alertness")
        Assert.Equal(1, Alert.Mods.Count)
        C.HandleRemoveMods(Alert, "Extended from AD:Alertness")
        Assert.Equal(0, Alert.Mods.Count)
    End Sub

    <Fact>
    Public Sub AMitigatorModifierStaysInForceWhenAnotherModifierFollowsIt()
        Dim C As GCACharacter = NewChar()
        Dim Alert As GCATrait = Add(C, "Alertness", TraitTypes.Ads)
        ' A modifier tagged as a mitigator is created first and a library limitation is added
        ' after it. After recalculating, the trait must still be marked mitigated, and Perception
        ' is expected to equal IQ.
        C.CreateNewMod(C.Library.ReturnModTagList("Mitigator, -60%, mitigator(yes)"), "Limitations", Alert)
        C.AddModFromSystem(C.Library.GetModifier("Noisy from Limitations").SysCollectionKey, Alert)
        C.RecalculateAll()
        Assert.Equal("yes", Alert.TagItem("mitigated"))
        Assert.Equal(Trait(C, "IQ", TraitTypes.Stats).Score, Trait(C, "Perception", TraitTypes.Stats).Score)
    End Sub

    <Fact>
    Public Sub ASearchWithoutExtensionFindsTheEntryOfItsTypeOrAnyTypeAmongSameNamedOnes()
        Dim L As New SortedRefCollection
        ' Three entries are named Bow: a skill without an extension and two advantages with
        ' extensions.
        L.Add(New RefItem With {.Name = "Bow", .ItemType = TraitTypes.Skills}, "k1")
        L.Add(New RefItem With {.Name = "Bow", .NameExt = "Long", .ItemType = TraitTypes.Ads}, "k2")
        L.Add(New RefItem With {.Name = "Bow", .NameExt = "Short", .ItemType = TraitTypes.Ads}, "k3")
        ' Searching without an extension, a Skills search and an any-type search with 0 both find
        ' the skill at position 1. A Spells search finds nothing and gives 0.
        Assert.Equal(1L, L.ItemPositionNoExt("", "Bow", TraitTypes.Skills))
        Assert.Equal(1L, L.ItemPositionNoExt("", "Bow", 0))
        Assert.Equal(0L, L.ItemPositionNoExt("", "Bow", TraitTypes.Spells))
    End Sub
End Class
