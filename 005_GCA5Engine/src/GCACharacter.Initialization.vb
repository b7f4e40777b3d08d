' Builds a character's working data. It copies categories, groups, bonus classes, symbols, damage
' breaks and stats from MyLibrary into per-character collections, and it fills a default body and
' hit table. InitializeData resets every collection and scalar to its starting value. It also
' depends on its steps running in order: settings before the campaign, and DefaultBodyType before
' InitBody and InitHitTable. InitStats turns off automatic recalculation while it adds the system
' attributes, then does one full recalculation at the end. LoadSchemas builds XmlReaderSettings
' that validate documents against the gca5.xsd schema and report errors through Notify.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Partial Public Class GCACharacter
    Implements ITaggedObject

    '============================================================================================================
    '       character class fields
    '============================================================================================================

    '============================================================================================================
    '       character initialization methods
    '============================================================================================================

#Region "        add items table from library methods"

    ''' <summary>
    ''' Replaces DamageBreaks with a fresh list. Each library break is copied into a new DamageBreak
    ''' through CopyTo, so later edits to the character's list do not reach the library entries. The
    ''' library list is walked by 0-based index.
    ''' </summary>
    Public Sub InitDamageBreaks(Optional ByVal Quiet As Boolean = False)
        If Not Quiet Then
            WorkPrint(Indent() & "Initializing damage conversions...", Priority.None)
        End If

        DamageBreaks = New List(Of DamageBreak)

        Dim i As Integer
        Dim newBreak As DamageBreak, libBreak As DamageBreak
        For i = 0 To MyLibrary.DamageBreaks.Count - 1
            libBreak = MyLibrary.DamageBreaks(i)
            newBreak = New DamageBreak
            libBreak.CopyTo(newBreak)
            DamageBreaks.Add(newBreak)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Cats and CombinedCats from the 1-based library category collection. The same new
    ''' Category object goes into both collections, so a change to a category made through one
    ''' collection shows up in the other. Only Name, Code and ItemType are copied, so Flag keeps its
    ''' default.
    ''' </summary>
    Public Sub InitCats(Optional ByVal Quiet As Boolean = False)
        If Not Quiet Then
            WorkPrint(Indent() & "Initializing categories...", Priority.None)
        End If

        Cats = New SortedCatCollection
        CombinedCats = New SortedCatCollection

        Dim i As Integer
        Dim newCat As Category
        For i = 1 To MyLibrary.Cats.Count()
            newCat = New Category
            newCat.Name = MyLibrary.Cats(i).Name
            newCat.Code = MyLibrary.Cats(i).Code
            newCat.ItemType = MyLibrary.Cats(i).ItemType
            Cats.Add(newCat)
            CombinedCats.Add(newCat)
        Next
    End Sub

    ''' <summary>
    ''' Merges library and character categories into a new collection that then replaces
    ''' CombinedCats. Every library category goes in first, flagged FoundInLibOnly. Each character
    ''' category is then matched by its CollectionKey. For example, if "Skills" exists in both, the
    ''' library entry already in the collection is reflagged FoundInBothCharAndLib, and the
    ''' character copy is dropped. If a character category has no library match, its copy is added
    ''' with FoundInCharOnly.
    ''' </summary>
    Public Sub InitCombinedCatList()
        Dim cat As Category
        Dim key As String
        Dim combined As SortedCatCollection = New SortedCatCollection
        Dim newCat As Category

        For Each cat In MyLibrary.Cats
            key = cat.CollectionKey
            newCat = New Category
            newCat.Name = cat.Name
            newCat.Code = cat.Code
            newCat.ItemType = cat.ItemType
            newCat.Flag = Category.CategoryFlags.FoundInLibOnly
            combined.Add(newCat)
        Next

        For Each cat In Cats
            key = cat.CollectionKey
            newCat = New Category
            newCat.Name = cat.Name
            newCat.Code = cat.Code
            newCat.ItemType = cat.ItemType
            newCat.Flag = Category.CategoryFlags.FoundInCharOnly
            ' On a match, newCat is pointed at the entry already in the merged collection, so the
            ' flag change applies to that entry and the freshly built copy is discarded.
            If combined.Contains(key) Then
                newCat = combined(key)
                newCat.Flag = Category.CategoryFlags.FoundInBothCharAndLib
            Else
                combined.Add(newCat)
            End If
        Next

        CombinedCats = combined
    End Sub

    ''' <summary>
    ''' Replaces Groups with an empty GroupsManager and lets the library's GroupsManager copy its
    ''' contents into it.
    ''' </summary>
    Public Sub InitGroups(Optional ByVal Quiet As Boolean = False)
        If Not Quiet Then
            WorkPrint(Indent() & "Initializing groups...", Priority.None)
        End If

        Groups = New GroupsManager
        MyLibrary.Groups.CopyTo(Groups)
    End Sub

    ''' <summary>
    ''' Copies each library bonus class into a new object owned by this character. Entries are keyed
    ''' by CollectionKey, and Collection.Add throws if two classes share a key.
    ''' </summary>
    Public Sub InitBonusClasses(Optional ByVal Quiet As Boolean = False)
        If Not Quiet Then
            WorkPrint(Indent() & "Initializing bonus classes...", Priority.None)
        End If

        BonusClasses = New Collection

        Dim libClass As BonusClass, newClass As BonusClass
        For Each libClass In MyLibrary.BonusClasses
            newClass = New BonusClass
            libClass.CopyTo(newClass)
            newClass.Owner = Me
            BonusClasses.Add(newClass, newClass.CollectionKey)
        Next
    End Sub

    ''' <summary>
    ''' Copies each library flag symbol, keyed by Name. A Collection rejects a duplicate key with an
    ''' exception, so symbol names must be unique.
    ''' </summary>
    Public Sub InitSymbols(Optional ByVal Quiet As Boolean = False)
        If Not Quiet Then
            WorkPrint(Indent() & "Initializing symbols...", Priority.None)
        End If

        Symbols = New Collection

        Dim libSymbol As FlagSymbol, newSymbol As FlagSymbol
        For Each libSymbol In MyLibrary.Symbols
            newSymbol = New FlagSymbol
            libSymbol.CopyTo(newSymbol)
            Symbols.Add(newSymbol, newSymbol.Name)
        Next
    End Sub

    ''' <summary>
    ''' Adds every library item of type 1 to the character through AddItemFromSystem. If the library
    ''' holds no items at all, it adds a single placeholder item instead.
    ''' </summary>
    Public Sub InitStats(Optional ByVal Quiet As Boolean = False)
        If Not Quiet Then
            WorkPrint(Indent() & "Initializing attributes...", Priority.None)
        End If

        Dim stat As SystemTrait
        Dim stats As SortedSystemTraitCollection
        Dim i As Integer
        Dim tmp As String
        ' Saves the current NoAutoRecalc setting so it can be restored after the bulk add. While
        ' it is True, each AddItemFromSystem call does not trigger a recalculation, and one
        ' RecalculateAll at the end does the work instead.
        Dim oldNoAutoRecalc As Boolean = EngineConfig.NoAutoRecalc

        EngineConfig.NoAutoRecalc = True

        If MyLibrary.Items.Count() = 0 Then
            ' The placeholder is written in the saved-item tag format and added as type 1, so the
            ' attribute list is never empty even without library data.
            tmp = "idkey(1)|,name(NO DATA),cat(),basevalue(0),mainwin(1),display(no),syslevels(0),basescore(0),bonuslist(),needscheck(-1),taboofailed(0)"
            AddItemFromSaved(1, tmp)
        Else
            stats = MyLibrary.ItemsByType(1)
            For i = 1 To stats.Count()
                stat = stats(i)
                AddItemFromSystem(stat.CollectionKey, "", False, False, False)
            Next
        End If

        EngineConfig.NoAutoRecalc = oldNoAutoRecalc

        ' Looks up the "Tech Level" item of type 1. Any position above 0 means it was found. If
        ' Settings.DefaultTL is numeric, it is normalized through Val before being stored as
        ' basevalue; "3" stays "3". Calculate then runs on that item alone, whether or not
        ' basevalue changed.
        i = ItemPositionByNameAndExt("Tech Level", 1, 0)
        If i > 0 Then
            If IsNumeric(Settings.DefaultTL) Then
                Items(i).TagItem("basevalue") = Val(Settings.DefaultTL).ToString()
            End If
            Items(i).Calculate()
        End If

        RecalculateAll(False, False)
    End Sub

#End Region


#Region "        initialization methods"
#Region "        general initialization method"

    'initializes all the collection objects.
    Private Sub InitializeData()
        ' Resets the character to an empty state. Order matters here: InitSettings must come
        ' before CampaignInfo, which takes Settings. DefaultBodyType must be set before InitBody
        ' and InitHitTable read it. Viewports are created last, after all other collections exist.
        Substitutions = New Dictionary(Of String, Collection)
        InitModeTagNames()

        Dim i As Integer
        ' Creates one grouping-options object for each of the twelve trait types, 1 to 12, casting
        ' the index to TraitTypes.
        For i = 1 To 12
            TraitGrouping(i) = New TraitListGroupingOptions
            TraitGrouping(i).AppliesTo = CType(i, TraitTypes)
        Next

        LoadOuts = New LoadOutManager(Me)
        Transforms = New TransformManager(Me)
        CachedTokens = New TokenCollection
        Messages = New Collection
        DeletedItems = New Collection
        RecalcItems = New SortedTraitCollection
        Affects = New SortedTraitCollection
        AffectedByBonuses = New BonusCollection
        AffectedByConditionals = New BonusCollection
        BonusClasses = New Collection
        charDeleteItemKeys = New StringCollection
        charAddedItemsStack = New SortedTraitCollection
        ChangeLog = New Collection
        AutoResponses = New StringCollection
        Items = New SortedTraitCollection
        Tags = New Dictionary(Of String, String)

        ' ItemsByType gets one empty sorted collection for each trait type, keyed "k1" through
        ' "k12", so lookups by type number find a collection even before any items are added.
        ItemsByType = New TraitsByTypeCollection
        For i = 1 To 12
            Dim typeItems As SortedTraitCollection = New SortedTraitCollection
            ItemsByType.Add(typeItems, "k" & CStr(i))
        Next

        Bonuses = New BonusCollection
        Conditionals = New BonusCollection
        Taboos = New Collection
        Cats = New SortedCatCollection
        CombinedCats = New SortedCatCollection
        Groups = New GroupsManager
        SkillTypes = New List(Of SkillCosts)
        BasicDamageList = New List(Of BasicDamage)
        DamageBreaks = New List(Of DamageBreak)
        Symbols = New Collection
        DefaultBodyImage = New ImageReference
        BodyImageStore = New ImageStore
        DefaultHitTable = New HitLocationTable

        ' The tab-name array is sized to 13 slots so trait type numbers 1 to 12 can index it
        ' directly; slot 0 is left empty. The array is filled only when Library is set.
        If Library IsNot Nothing Then
            ReDim UserTraitTabNames(12)
            UserTraitTabNames(0) = ""
            For i = 1 To 12
                UserTraitTabNames(i) = Library.CustomTabName(i)
            Next
        End If

        Flags = 0
        pDirty = False
        ' Picks a file name in the auto-backup folder that UniqueFilename returns, with the .gca5
        ' extension, for temporary backups of this character.
        TempBackupFileName = UniqueFilename(EngineConfig.AutoBackupFolder, ".gca5")
        FileName = ""
        pLastKey = 0
        Name = ""
        Player = EngineConfig.DefaultPlayerName
        DateCreated = Date.Today.ToLongDateString()
        Portrait = ""
        InPlay = False
        DefaultBodyType = "Humanoid"
        Race = "Human"
        Height = ""
        Weight = ""
        Age = ""
        Appearance = ""
        Description = ""
        Notes = ""

        pPrintSheet = EngineConfig.DefaultPrintSheet
        pQuickView = EngineConfig.DefaultQuickView
        ' The alternate print and export sheet lists are copied item by item from EngineConfig, so
        ' the character gets its own collection objects rather than references to the
        ' configuration's lists.
        pAltPrintSheets = New Collection
        For i = 1 To EngineConfig.AlternatePrintSheets.Count
            pAltPrintSheets.Add(EngineConfig.AlternatePrintSheets(i))
        Next

        pExportSheet = EngineConfig.DefaultExportSheet
        pAltExportSheets = New Collection
        For i = 1 To EngineConfig.AlternateExportSheets.Count
            pAltExportSheets.Add(EngineConfig.AlternateExportSheets(i))
        Next

        ShowCharacterTraitSymbols = EngineConfig.ShowCharacterTraitSymbols
        AllowUserTraitOrdering = EngineConfig.AllowUserTraitOrdering
        RenderNonLoadoutItemsInactive = EngineConfig.RenderNonLoadoutItemsInactive
        GrayOutInactiveItems = EngineConfig.GrayOutInactiveItems
        IncludeUnassignedItemsInCurrentLoadout = EngineConfig.IncludeUnassignedItemsInCurrentLoadout

        InitSettings()
        Campaign = New CampaignInfo(Settings)

        ' These arrays get slots 0 to 12 so they can be indexed by trait type number.
        ReDim pRefreshList(12)
        ReDim pCount(12)
        ReDim pCost(12)

        TotalCost = 0
        UnspentPoints = 0
        TotalWeight = 0
        AgainstDisadLimit = 0

        CurrentLoadout = ""
        CurrentLoad = 0
        EncumbranceLevel = 0

        ' Clears the six facing values, indexed 1 to 6.
        For i = 1 To 6
            pFacingDB(i) = 0
        Next
        pHexMask = "------"
        pOtherPD = ""
        pOtherDR = ""

        BaseSW = ""
        BaseTH = ""
        BaseSwAdds = 0
        BaseSwDice = 0
        BaseTHAdds = 0
        BaseTHDice = 0

        ParryIDKey = 0
        ParryUsing = ""
        ParryScore = 0
        BlockIDKey = 0
        BlockUsing = ""
        BlockScore = 0

        InitBody()
        InitHitTable()

        Viewports = New TraitViewportManager(Me)
        Viewports.InitActiveTraitViewports(False)
    End Sub

#End Region

#Region "        initialize settings and hit tables"


#Region "       initialize current settings"

    Public Sub InitSettings()

        ' Settings is built from the library's settings through the LibrarySettings constructor.
        ' CampaignInfo is created from this object in InitializeData.
        Settings = New LibrarySettings(MyLibrary.Settings)

    End Sub

#End Region

#End Region

#Region "        Initialize default body and hit table"
#Region "        Init Body methods."
    ''' <summary>
    ''' Fills NewBody from the library body whose key equals NewBodyType in lower case, copied with
    ''' CopyTo. For example, "Humanoid" is looked up as "humanoid". If no library body matches,
    ''' NewBody is cleared and rebuilt as the stock humanoid from tagged data.
    ''' </summary>
    Public Sub InitBody(ByVal NewBody As Body, ByVal NewBodyType As String)

        Dim LibBody As Body
        If MyLibrary.Bodies.Contains(NewBodyType.ToLower) Then
            LibBody = CType(MyLibrary.Bodies(NewBodyType.ToLower), Body)

            LibBody.CopyTo(NewBody)

        Else

            '--default humanoid body

            NewBody.Clear()
            NewBody.Name = "Humanoid"
            NewBody.AddTaggedData("description(Stock humanoid. B 552)")
            ' Each group list runs from the part itself to broader sets and always ends with All,
            ' so a single location belongs to every wider group that contains it. Parts given
            ' display, expanded and posx/posy values are the top-level entries with screen
            ' positions; left and right sub-parts carry only name and group.
            NewBody.AddTaggedData("name(Vitals), group(Skin, All, Full Suit, Body, Torso, Vitals)")
            NewBody.AddTaggedData("name(Head), group(Head, Skin, All)")
            NewBody.AddTaggedData("name(Eyes), group(Head, Eyes, All), display(-1), expanded(-1), posx(100), posy(0)")
            NewBody.AddTaggedData("name(Left Eye), group(Head, Left Eye, Eyes, All)")
            NewBody.AddTaggedData("name(Right Eye), group(Head, Right Eye, Eyes, All)")
            NewBody.AddTaggedData("name(Neck), group(Neck, Body, Full Suit, Skin, All), display(-1), expanded(-1), posx(100), posy(81)")
            ' The skull is the only stock location given a base DR, set to 2 in both basedr and
            ' dr.
            NewBody.AddTaggedData("name(Skull), group(Head, Skull, Skin, All), basedr(2), dr(2), display(-1), expanded(-1), posx(328), posy(0)")
            NewBody.AddTaggedData("name(Face), group(Head, Face, Skin, All), display(-1), expanded(-1), posx(328), posy(81)")
            NewBody.AddTaggedData("name(Torso), group(Torso, Body, Full Suit, Skin, All), display(-1), expanded(-1), posx(100), posy(179)")
            NewBody.AddTaggedData("name(Groin), group(Groin, Body, Full Suit, Skin, All), display(-1), expanded(-1), posx(393), posy(449)")
            NewBody.AddTaggedData("name(Arms), group(Arms, Limbs, Full Suit, Skin, All), display(-1), expanded(-1), posx(401), posy(212)")
            NewBody.AddTaggedData("name(Left Arm), group(Left Arm, Arms, Limbs, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Right Arm), group(Right Arm, Arms, Limbs, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Hands), group(Hands, Full Suit, Skin, All), display(-1), expanded(-1), posx(417), posy(293)")
            NewBody.AddTaggedData("name(Left Hand), group(Left Hand, Hands, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Right Hand), group(Right Hand, Hands, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Legs), group(Legs, Limbs, Full Suit, Skin, All), display(-1), expanded(-1), posx(349), posy(555)")
            NewBody.AddTaggedData("name(Left Leg), group(Left Leg, Legs, Limbs, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Right Leg), group(Right Leg, Legs, Limbs, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Feet), group(Feet, Full Suit, Skin, All), display(-1), expanded(-1), posx(349), posy(640)")
            NewBody.AddTaggedData("name(Left Foot), group(Left Foot, Feet, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Right Foot), group(Right Foot, Feet, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Body), group(Body, Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Full Suit), group(Full Suit, Skin, All)")
            NewBody.AddTaggedData("name(Skin), group(Skin, All)")
            NewBody.AddTaggedData("name(All), group(All)")

        End If
    End Sub
    ''' <summary>
    ''' Uses the character's DefaultBodyType to fill a body supplied by the caller.
    ''' </summary>
    Public Sub InitBody(ByVal NewBody As Body)
        InitBody(NewBody, DefaultBodyType)
    End Sub

    ''' <summary>
    ''' Replaces DefaultBody with a new Body each call, so any earlier default body object is no
    ''' longer referenced by DefaultBody.
    ''' </summary>
    Public Sub InitBody()
        DefaultBody = New Body
        InitBody(DefaultBody, DefaultBodyType)

    End Sub

    ''' <summary>
    ''' Copies the library hit table whose key equals NewBodyType in lower case. Otherwise it
    ''' appends the stock humanoid rows. Unlike InitBody, the fallback does not clear the target
    ''' first, so a reused table keeps its earlier rows; the parameterless overload always passes a
    ''' new table.
    ''' </summary>
    Public Sub InitHitTable(NewHitTable As HitLocationTable, NewBodyType As String)
        Dim LibTable As HitLocationTable
        If MyLibrary.HitTables.Contains(NewBodyType.ToLower) Then
            LibTable = CType(MyLibrary.HitTables(NewBodyType.ToLower), HitLocationTable)
            LibTable.CopyTo(NewHitTable)
        Else

            '--default humanoid hit table
            NewHitTable.Name = "Humanoid"
            NewHitTable.Description = "Like a human."


            ' The roll ranges cover every total from 3 to 18 exactly once: 3-4, 5, 6-7, 8, 9-10,
            ' 11, 12, 13-14, 15, 16 and 17-18. Eye and Vitals use "-" because they are not on the
            ' random roll. The notes values refer to the numbered note rows added below.
            NewHitTable.AddTaggedData("roll(-), location(Eye), penalty(-9), notes(1,2)")
            NewHitTable.AddTaggedData("roll(3-4), location(Skull), penalty(-7), notes(1,3)")
            NewHitTable.AddTaggedData("roll(5), location(Face), penalty(-5), notes(1,4)")
            NewHitTable.AddTaggedData("roll(6-7), location(Right Leg), penalty(-2), notes(5)")
            NewHitTable.AddTaggedData("roll(8), location(Right Arm), penalty(-2), notes(5,6)")
            NewHitTable.AddTaggedData("roll(9-10), location(Torso), penalty(0)")
            NewHitTable.AddTaggedData("roll(11), location(Groin), penalty(-3), notes(1,7)")
            NewHitTable.AddTaggedData("roll(12), location(Left Arm), penalty(-2), notes(5,6)")
            NewHitTable.AddTaggedData("roll(13-14), location(Left Leg), penalty(-2), notes(5)")
            NewHitTable.AddTaggedData("roll(15), location(Hand), penalty(-4), notes(6,8,9)")
            NewHitTable.AddTaggedData("roll(16), location(Foot), penalty(-4), notes(8,9)")
            NewHitTable.AddTaggedData("roll(17-18), location(Neck), penalty(-5), notes(1,10)")
            NewHitTable.AddTaggedData("roll(-), location(Vitals), penalty(-3), notes(1,11)")
            ' Note rows use note(n) to match the numbers listed in each location's notes tag.
            NewHitTable.AddTaggedData("note(1), text(An attack that misses by 1 hits the torso instead.)")
            NewHitTable.AddTaggedData("note(2), text(Only impaling, piercing, and tight-beam burning attacks can target the eye – and only from the front or sides. Injury over HP/10 blinds the eye. Otherwise, treat as skull, but without the extra DR!)")
            NewHitTable.AddTaggedData("note(3), text(The skull gets an extra DR 2. Wounding modifier is ¥4. Knockdown rolls are at -10. Critical hits use the Critical Head Blow Table (p. 556). Exception: These special effects do not apply to toxic damage.)")
            NewHitTable.AddTaggedData("note(4), text(Jaw, cheeks, nose, ears, etc. If the target has an open-faced helmet, ignore its DR. Knockdown rolls are at -5. Critical hits use the Critical Head Blow Table. Corrosion damage gets a ¥1.5 wounding modifier, and if it inflicts a major wound, it also blinds one eye (both eyes on damage over full HP). Random attacks from behind hit the skull instead.)")
            NewHitTable.AddTaggedData("note(5), text(Limb. Reduce the wounding multiplier of large piercing, huge piercing, and impaling damage to ¥1. Any major wound (loss of over 1/2 HP from one blow) cripples the limb. Damage beyond that threshold is lost.)")
            NewHitTable.AddTaggedData("note(6), text(If holding a shield, double the penalty to hit: -4 for shield arm, -8 for shield hand.)")
            NewHitTable.AddTaggedData("note(7), text(Human males and the males of similar species suffer double shock from crushing damage, and get -5 to knockdown rolls. Otherwise, treat as a torso hit.)")
            NewHitTable.AddTaggedData("note(8), text(Extremity. Treat as a limb, except that damage over 1/3 HP in one blow inflicts a crippling major wound. Excess damage is still lost.)")
            NewHitTable.AddTaggedData("note(9), text(If rolling randomly, roll 1d: 1-3 is right, 4-6 is left.)")
            NewHitTable.AddTaggedData("note(10), text(Neck and throat. Increase the wounding multiplier of crushing and corrosion attacks to ¥1.5, and that of cutting damage to ¥2. At the GM’s option, anyone killed by a cutting blow to the neck is decapitated!)")
            NewHitTable.AddTaggedData("note(11), text(Heart, lungs, kidneys, etc. Increase the wounding modifier for an impaling or any piercing attack to ¥3. Increase the wounding modifier for a tight-beam burning attack to ¥2. Other attacks cannot target the vitals.)")

        End If
    End Sub

    ''' <summary>
    ''' Uses the character's DefaultBodyType to fill a hit table supplied by the caller.
    ''' </summary>
    Public Sub InitHitTable(NewHitTable As HitLocationTable)
        InitHitTable(NewHitTable, DefaultBodyType)
    End Sub

    ''' <summary>
    ''' Always starts from a new HitLocationTable, so the appended humanoid fallback rows never mix
    ''' with earlier contents.
    ''' </summary>
    Public Sub InitHitTable()
        DefaultHitTable = New HitLocationTable()
        InitHitTable(DefaultHitTable, DefaultBodyType)
    End Sub

#End Region

#End Region
#End Region

    Public Function FileReadGCA5InferXMLSchema(ByVal FileNameWithPath As String) As Boolean

        Return True

    End Function
    ''' <summary>
    ''' Handles problems found while the schema file itself is read. It builds a message from the
    ''' exception text and its line number and shows it in a message box.
    ''' </summary>
    Private Sub XMLSchemaReadingHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Dim MyString As String


        MyString = e.Exception.ToString + vbLf + "line: " & e.Exception.LineNumber
        MsgBox(MyString)
        Debugger.Break()
    End Sub
    ''' <summary>
    ''' Handles validation errors found while a document is read with the settings from LoadSchemas.
    ''' Each error is reported through Notify at red priority, and reading goes on.
    ''' </summary>
    Private Sub XMLValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Notify(String.Format("Read Validation Error: {0}", e.Message), Priority.Red)
    End Sub
    ''' <summary>
    ''' Reads gca5.xsd from BaseSystemDataFolder, adds it to TestSchemaSet and returns reader
    ''' settings that validate against that set. The folder path is joined directly to the file
    ''' name, so it must end with a separator.
    ''' </summary>
    Private Function LoadSchemas() As XmlReaderSettings
        Dim myConfigReaderSchema As XmlSchema = New XmlSchema()

        ' The schema reader is closed right after XmlSchema.Read, before the schema is used.
        Dim readxsd As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "gca5.xsd")

        Dim readerValidationHandler As Schema.ValidationEventHandler = New Schema.ValidationEventHandler(AddressOf Me.XMLSchemaReadingHandler)

        ' Read schema
        myConfigReaderSchema = XmlSchema.Read(readxsd, readerValidationHandler)
        readxsd.Close()

        ' Add schema to SchemaSet
        TestSchemaSet.Add(myConfigReaderSchema)

        'Write schemas
        Dim writer As StringWriter = New StringWriter
        For Each schemaImported As XmlSchema In TestSchemaSet.Schemas
            schemaImported.Write(writer)
        Next

        Dim settingsReader As XmlReaderSettings = New XmlReaderSettings()
        ' The settings require a complete document with a single root element and schema
        ' validation. Any validation issue goes to XMLValidationCallBack, and the returned
        ' settings are meant to be passed to XmlReader.Create.
        settingsReader.Schemas = TestSchemaSet                   'add SchemaSet to XmlReaderSettings

        settingsReader.ConformanceLevel = ConformanceLevel.Document
        settingsReader.ValidationType = ValidationType.Schema

        AddHandler settingsReader.ValidationEventHandler, New Schema.ValidationEventHandler(AddressOf Me.XMLValidationCallBack)


        Return settingsReader

    End Function


End Class
